/*
 * Reads every *.sql file in the Obneren\Filters folder under the common application data folder
 * into a list of PbxItem name and content pairs, whose ToString returns the file name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

internal sealed partial class PbxRepository {
	public static List<PbxItem> LoadFilters(bool multiShema) {
		// Фильтры собираются из указанной директории.
		//
		DirectoryInfo di = null;
		FileInfo[] files = null;
		List<PbxItem> sqlFiles = new List<PbxItem>();
		try {
			di = new DirectoryInfo(Path.Combine(
										Environment.GetFolderPath(
											Environment.SpecialFolder.CommonApplicationData
										),
										"Obneren\\Filters"
									)
								);
			if (multiShema) {
				// With multiShema the list starts with an item whose name and content are both
				// empty.
				sqlFiles.Add(new PbxItem(string.Empty, string.Empty));
			}
			files = di.GetFiles("*.sql");
			foreach (FileInfo file in files) {
				// A file that fails to read is skipped, and the loop goes on.
				try {
					string content = File.ReadAllText(file.FullName, Encoding.Default);
					sqlFiles.Add(new PbxItem(file.Name, content));
				} catch {
				}
			}
		} catch { }
		// If the folder itself fails, the list holds whatever was already added, possibly nothing.
		return sqlFiles;
	}

	public sealed partial class PbxItem {
		private string filename;
		public string GetName() {
			return this.filename;
		}
		private void SetName(string value) {
			this.filename = value;
		}

		private string content;
		public string GetContent() {
			return this.content;
		}
		private void SetContent(string value) {
			this.content = value;
		}

		public override string ToString() {
			return this.GetName();
		}
	}
}
