internal sealed partial class PbxRepository {
	public sealed partial class PbxItem {
		/// <summary>
		/// A filter: its file name and its SQL text.
		/// </summary>
		public PbxItem(string name, string content) {
			SetName(name);
			SetContent(content);
		}
	}
}
