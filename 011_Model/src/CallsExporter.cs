/*
 * Writes the rows of a call comparison to other formats: an HTML table from a DataGridView bound
 * to a DataTable, a fixed twelve-column Access table from a SourceGrid grid, and an XML file from
 * a DataTable. For the instance path, the constructor keeps the grid, the target path and the
 * mode, and ExportWhenEnabled then dispatches to WriteHtml. The Access and XML exports are static
 * and take everything as arguments. Each method catches its own exceptions instead of passing them
 * to the caller.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.IO;
using System.Data.OleDb;
using SourceGrid;


#region Вспомогательные классы экспорта

internal sealed partial class CallsExporter
{
	#region Поля
	
	private System.Windows.Forms.DataGridView dataGridView;
	
	/// <summary>
	/// Opened by WriteHtml for each export and closed in its finally block, which also flushes what
	/// was written.
	/// </summary>
	private System.IO.StreamWriter writer;
	
	private System.Text.StringBuilder builder = new System.Text.StringBuilder();
	
	/// <summary>
	/// Тип экспорта
	/// </summary>
	private ExportMode exportMode;
	
	/// <summary>
	/// Путь для файла который сохраняем
	/// </summary>
	private string filePath;
	
	#endregion
	#region Конструкторы
	
	/// <summary>
	/// Конструктор. sender это DataGridView с данными для экспорта
	/// </summary>
	public CallsExporter(System.Windows.Forms.DataGridView sender, System.String filename, ExportMode exportType)
	{
		// Only stores the arguments; nothing is read or written until an export method runs.
		dataGridView = sender;
		exportMode = exportType;
		filePath = filename;
	}
	#endregion
	#region Методы
	/// <summary>
	/// Экспорт данных в html таблицу
	/// </summary>
	public void ExportWhenEnabled()
	{
		// Only ExportMode.Html has a case, so any other mode returns without writing anything.
		switch (exportMode)
		{
			case ExportMode.Html:
				{
					WriteHtml();
					break;
				}
		}
	}
	
	/// <summary>
	/// Экспорт таблицы в HTML.
	/// </summary>
	public void WriteHtml()
	{
		try
		{
			System.String bg = "";
			System.Windows.Forms.DataGridViewTextBoxColumn var_results;
			System.String line;
			System.String color_background = "";
			
			//совдание HTMl файла в задом
			if(File.Exists(filePath)) File.Delete(filePath);
			
			// Any existing file at filePath was deleted just above, so each run writes a fresh
			// file rather than appending.
			writer = File.CreateText(filePath);
			writer.WriteLine("<html><body><table style='border-width:1px'>");
			
			writer.WriteLine(System.String.Format("<tr>", color_background));
			// The foreach casts every column to DataGridViewTextBoxColumn, so a column of any
			// other type throws here and control moves to the catch below.
			foreach(System.Windows.Forms.DataGridViewTextBoxColumn i in dataGridView.Columns)
			{
				//записываем заголовки
				var_results = i;
				writer.WriteLine(System.String.Format("<td style=\"border: 2px solid \">{0}</td>", var_results.HeaderText));
			}
			writer.WriteLine(System.String.Format("</tr>", color_background));
			System.Object[] row;
			// Rows are read by position from the DataTable set as the grid's DataSource, not from
			// the grid cells, so the grid must be bound directly to a DataTable.
			for(System.Int32 j = 0; j < dataGridView.RowCount - 1; j++)
			{
				//записываем данные в строках
				row = ((System.Data.DataTable)dataGridView.DataSource).Rows[j].ItemArray;
				line = "";
				RowStatus select_case = RowStatus.Matched;
				foreach(System.Object i in row)
				{
					//проверка даты для изменения формата записи
					try
					{
						// A value that parses as a date is first formatted with "F". If that text
						// contains 1899, only the time ("T") is written; if it contains 0:00:00,
						// only the long date ("D") is written; otherwise the full form is written.
						// A value Parse rejects throws, and the catch writes its plain ToString
						// text instead.
						bg = System.DateTime.Parse(i.ToString()).ToString("F");
						if(bg.Contains("1899"))
						{
							bg = System.DateTime.Parse(i.ToString()).ToString("T");
						}
						else if(bg.Contains("0:00:00"))
						{
							bg = System.DateTime.Parse(i.ToString()).ToString("D");
						}
						else
						{
							bg = System.DateTime.Parse(i.ToString()).ToString("F");
						}
						line += System.String.Format("<td style=\"border: 2px solid #000000\">{0}</td>", bg);
						
					}
					catch
					{
						line += System.String.Format("<td style=\"border: 2px solid #000000\">{0}</td>", i.ToString());
					}
					
				}
				if(select_case == RowStatus.Different)
				{
					color_background = "style=\"background-color:#ffcc66\"";
				}
				else if(select_case == RowStatus.NotFound)
				{
					color_background = "style=\"background-color:#FF6666\"";
				}
				else
				{
					color_background = "style=\"background-color:#99FF66\"";
				}
				// The row's cells are collected in line first, so the opening tr with its
				// background style can be written before them.
				writer.WriteLine(System.String.Format("<tr {0}>", color_background));
				
				writer.WriteLine(line);
				
				writer.WriteLine("</tr>");
			}
			writer.WriteLine("</table ></body></html>");
		}
		catch (System.Exception e)
		{
			if(writer != null)
			{
				writer.WriteLine("</table ></body></html>");
				writer.WriteLine("<tr><td>" + e.Message + "</td><td>" + e.StackTrace + "</td></tr>");
			}
		}
		finally
		{
			// Runs on success and on failure, so the file is released whenever it was opened, even
			// if writing stopped partway.
			if(writer != null) writer.Close();
		}
	}
	/// <summary>
	/// Экспорт в Access
	/// </summary>
	public static void ExportToAccess(System.String fileName, SourceGrid.Grid dataGrid)
	{
		System.Data.OleDb.OleDbConnection conn = null;
		try
		{
			// The Jet 4.0 provider is given the folder that contains fileName as its data source,
			// not the file path itself.
			System.String connectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + System.IO.Path.GetDirectoryName(fileName) + ";";
			conn = new OleDbConnection(connectionString);
			conn.Open();
			// The table name is fixed. If that table already exists, the CREATE fails, the catch
			// shows the message, and no rows are inserted.
			System.String createQuery = "CREATE TABLE [Billing compare] ([Date Time Obneren] DATETIME,[Date Time Operator] DATETIME,[Delta start time] TIMESPAN,[Duration Obneren] TEXT(50),[Duration Operator] TEXT(50),[Number Obneren] TEXT(150),[Number Operator] TEXT(150),[Delta duration] TIMESPAN,[Cost Obneren] DECIMAL,[Cost Operator] DECIMAL,[Delta cost] DECIMAL,[to Aonent] TEXT(200))";
			
			OleDbCommand create = new OleDbCommand(createQuery, conn);
			
			create.ExecuteNonQuery();
			
			//записываем данные в запрос
			System.String insertQuery;
			System.Object[] row = new System.Object[12];
			
			// Fixed rows and columns are skipped. Grid column j goes to slot j-1, so with one
			// fixed column the twelve slots line up with the twelve table columns.
			for(System.Int32 i = dataGrid.FixedRows; i < dataGrid.RowsCount; i++)
			{
				for(System.Int32 j =dataGrid.FixedColumns; j < dataGrid.ColumnsCount; j++)
				{
					row[j-1] = dataGrid[i, j].Value;
				}
				
				//формирование запроса
				insertQuery = "INSERT INTO [Billing compare] ( [Date Time Obneren],[Date Time Operator],[Delta start time],[Duration Obneren],[Duration Operator],[Number Obneren],[Number Operator],[Delta duration],[Cost Obneren],[Cost Operator],[Delta cost],[to Aonent]) VALUES ( ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ? )";
				
				//на всякий случай подготовка комманд
				System.Data.OleDb.OleDbCommand insert = new OleDbCommand(insertQuery, conn);
				// OleDb binds ? placeholders by position, so parameters are added in slot order. A
				// null cell becomes DBNull so that the column receives a database NULL.
				foreach(System.Object value in row)
				{
					insert.Parameters.AddWithValue("?", value ?? System.DBNull.Value);
				}
				
				insert.ExecuteNonQuery();
			}
		}
		catch (System.Exception e)
		{
			System.Windows.Forms.MessageBox.Show("Save Access file: " + e.Message);
		}
		finally
		{
			// Once the connection exists, it is closed on every exit path, including after a
			// failed CREATE or INSERT.
			if(conn != null && conn.State != ConnectionState.Closed) conn.Close();
		}
	}
	/// <summary>
	/// Экспорт в XML
	/// </summary>
	public static void SaveDataTableXml(System.String fileName, System.Data.DataTable dataTable)
	{
		try
		{
			// The file is created and closed at once, so it exists before WriteXml writes to the
			// same path.
			System.IO.FileStream fs = System.IO.File.Create(fileName);
			fs.Close();
			
			// Working on a copy lets TableName be set from the file name without renaming the
			// caller's table. WriteSchema stores the column types along with the data.
			System.Data.DataTable dt = dataTable.Copy();
			// Наименование таблицы - имя файла без расширения
			dt.TableName = System.IO.Path.GetFileNameWithoutExtension(fileName);
			// Запись данных из DataTable на диск в формате XML
			dt.WriteXml(fileName, System.Data.XmlWriteMode.WriteSchema);
		}
		catch (System.Exception)
		{
		}
	}
	#endregion
}
#endregion
