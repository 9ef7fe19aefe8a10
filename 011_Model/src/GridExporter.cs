/*
 * Writes the contents of a SourceGrid virtual grid to a file in the Excel XML spreadsheet format.
 * The constructor stores the target path and the grid, and Export may replace either one before
 * writing. Export writes a header with three number styles, then width elements for the columns,
 * one Row per grid row with one Cell per column, and finally the closing footer. Each cell's value
 * is read through a CellContext and written as DateTime, Number or String data. Progress goes to
 * the handlers added with AddProgressHandler, and at least one must be added before Export because
 * the delegate is invoked directly.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Globalization;
using SourceGrid;

#region Export EXCEL

/// <summary>
/// Export DataGridViev vers EXCEL.
/// Format XML.
/// </summary>
public sealed class GridExporter
{


    #region Privates fields

    /// <summary>
    /// Inserted unchanged as the ss:Name of the single Worksheet.
    /// </summary>
    private string document_title;
    private string feuillename;
    private GridVirtual data_source;
    private string file_csv;

    #endregion

    #region Properties

    public string GetDocumentTitle()
        {return document_title;}

    public void SetDocumentTitle(string value)
        {document_title=value;}

    public string GetSheetName()
        {return feuillename;}

    public void SetSheetName(string value)
        {feuillename=value;}

    public GridVirtual GetGrid()
        {return data_source;}

    public void SetGrid(GridVirtual value)
        {data_source=value;}

    public string GetFilePath()
        {return file_csv;}

    public void SetFilePath(string value)
        {file_csv=value;}


    #endregion

    #region Delegate

    public delegate void ProgressCallback(int valeurs);
    /// <summary>
    /// Multicast delegate that is built by AddProgressHandler and RemoveProgressHandler and invoked
    /// by Export.
    /// </summary>
    private ProgressCallback deleg_progress;

    #endregion

    #region Methodes Peublic

    public GridExporter(string file, GridVirtual grid)
    {
        SetFilePath(file);
        SetGrid(grid);
    }


    public void AddProgressHandler(ProgressCallback add_m)
        {this.deleg_progress+=add_m;}

    public void RemoveProgressHandler(ProgressCallback delete_m)
        {this.deleg_progress-=delete_m;}

    /// <summary>
    /// A null grid keeps the stored grid, and an empty path keeps the stored path.
    /// </summary>
    public void Export(string source_file,GridVirtual data)
    {



        // Read once per export and used to turn culture-formatted numbers into the "." form that
        // the XML format expects.
        string decimal_separator= System.Globalization.NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator;

        if (data!= null)
            data_source=data;

        if (source_file!="")
            this.file_csv=source_file;

        // Export reports 1 at the start, then row percentages above 5, then 101 at the end, so 101
        // is never confused with a percentage reached during the loop.
        this.deleg_progress(1);


        // The styles s21 (time), s22 (short date) and s23 (date with time) are the ones DateTime
        // cells refer to further down.
        string header = "<?xml version=\"1.0\"?> <?mso-application progID=\"Excel.Sheet\"?>" +
"<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\"\n" +
" xmlns:o=\"urn:schemas-microsoft-com:office:office\"\n" +
" xmlns:x=\"urn:schemas-microsoft-com:office:excel\"\n" +
" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">\n" +
"<Styles>\n" +
" <Style ss:ID=\"s21\">" +
"  <NumberFormat ss:Format=\"hh:mm:ss\"/> " + 
"</Style>\n" +
"  <Style ss:ID=\"s22\">" +
"  <NumberFormat ss:Format=\"Short Date\"/> " + 
"</Style>\n" +
" <Style ss:ID=\"s23\">" +
"  <NumberFormat ss:Format=\"dd/mm/yyyy\\ hh:mm:ss\"/> " + 
"</Style>\n" +
"</Styles>\n" +
"<Worksheet ss:Name=\""+feuillename+"\">\n"+
"<Table>\n";
        string footer = "</Table>\n </Worksheet>\n </Workbook>\n"; 

    //*********************		
    //	 Ouvrir le fichier cible
    //*********************	


        //fichier Target de type Excel XML.
        StreamWriter target = new StreamWriter(file_csv);
        // Each Write goes straight to the file, so a partly written file is left behind if the
        // export stops midway.
        target.AutoFlush =true;
        string res="";

        //creation de l entete
        target.Write(header);

        // Starts at index 1, so no width element is written for column 0, while the row loop below
        // still writes a cell for every column.
        for (int cpt_columns=1;cpt_columns<data_source.Columns.Count;cpt_columns++)
            target.Write("<Column ss:AutoFitWidth=\"0\" ss:Width=\""+data_source.Columns.GetWidth(cpt_columns) +"\"/>");

        //parcourt les lignes
        for (int cpt_rows = 0;cpt_rows < data_source.Rows.Count; cpt_rows++)
        {

            //debut du ligne
            target.Write("<Row>");

            //parcourt les colonnes
            for (int cpt_columns = 0; cpt_columns < data_source.Columns.Count; cpt_columns++)
            {
                // Reset for each cell. If the conversion below throws, res stays empty and nothing
                // is written for that position.
                res="";

                object val;

                Position pos =new Position(cpt_rows,cpt_columns);
                SourceGrid.Cells.ICellVirtual  cell=data_source.GetCell( pos);
                CellContext ctxt=new CellContext(GetGrid(),pos,cell);
                val=ctxt.Value;

                //creation d une cellule
                if (val != null && val!= DBNull.Value) //le proprietaire cell peut etre null ; il faut faire attention !!!!
                {
                    Type type=val.GetType();
                    try
                    {
                        // Midnight values get the date-only style s22, and this test comes first.
                        // Year 1899 values get the time-only style s21. Anything else gets s23.
                        // Every value is written with the T separator, e.g. "2009-07-20T15:02:25".
                        if (type == typeof(System.DateTime))  
                        {   // resultat 2009-07-20T15:02:25.723
                            string value=((DateTime)val).ToString("yyyy-MM-dd'T'HH:mm:ss");
                            if (value.Contains("00:00:00"))
                                res=string.Format("<Cell ss:StyleID=\"s22\"><Data ss:Type=\"DateTime\">{0}</Data></Cell>", value);
                            else
                                if  (value.Contains("1899"))
                                    res=string.Format("<Cell ss:StyleID=\"s21\"><Data ss:Type=\"DateTime\">{0}</Data></Cell>", value);
                                else
                                    res=string.Format("<Cell ss:StyleID=\"s23\"><Data ss:Type=\"DateTime\">{0}</Data></Cell>", value);
                        }
                        else
                            if (type == typeof(System.TimeSpan))
                            {   // resultat 00:15:30

                                res = string.Format("<Cell><Data ss:Type=\"String\">{0}</Data></Cell>", ((TimeSpan)val).ToString());
                            }
                            else  if  (type== (typeof(int)) || type== (typeof(decimal)) || type== (typeof(double)) || type==(typeof(long)))
                            {
                                // For example, in a culture whose separator is ",", 3,5 is written
                                // as 3.5.
                                res=string.Format("<Cell><Data ss:Type=\"Number\">{0}</Data></Cell>", val.ToString().Replace(decimal_separator,"."));
                            }
                            else 
                            {
                                // Escaped because arbitrary text could contain XML markup
                                // characters. Numbers and dates are built from fixed formats and
                                // are not escaped.
                                res=string.Format("<Cell><Data ss:Type=\"String\">{0}</Data></Cell>", System.Security.SecurityElement.Escape(val.ToString()));
                            }
                    }
                    catch
                    {}
                }
                else 
                {
                    // Null and DBNull values still produce an empty cell, so the following cells
                    // keep their column positions.
                    res="<Cell><Data ss:Type=\"String\"></Data></Cell>";
                }
                // ecriture du résultat
                target.Write(res);
            }

            //fin de la ligne
            target.Write("</Row>");

            // Uses integer division. With 200 rows, row 11 gives 5 and is not reported, and row 12
            // gives 6 and is reported. The highest value reached in the loop stays below 100.
            if ((cpt_rows * 100 / (data_source.Rows.Count)) > 5)
            {
                this.deleg_progress((cpt_rows * 100 / (data_source.Rows.Count)));
            }
        }

        //ecriture de la queue 
        target.Write(footer);
        // Flushes and releases the file before completion is reported.
        target.Close();

        this.deleg_progress(101);
    }

    #endregion //Methodes Peublic

}

#endregion //Export Excel
