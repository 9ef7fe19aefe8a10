/*
 * Moves one provider's zone, tariff, telephone code and network data between a SQL Server database
 * and an XML document, in either direction. The constructor loads the Providers table and then
 * picks a direction from the provider code. A code of zero or more fills the shared DataSet from
 * the database, prunes tariff data the provider does not use and writes every table to an XML
 * file. A code of -1 imports a file on disk, and a code below -1 lets the user pick an operator
 * and imports the downloaded XML text. Import runs in one transaction, inserting the provider
 * first and then each section, and translates XML IDs to new database IDs through dictionaries
 * that later sections look up. A small progress window reports the current stage, and any
 * exception that reaches the outer handler rolls the whole import back.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Xml;
using System.Runtime.CompilerServices;
using System.Globalization;

using System.Data.SqlTypes;
using System.Threading;

using Obneren.Services;
using Obneren.Services.Properties;
using Obneren.Services.ProviderProcessor.Tables;

namespace Obneren.Services.ProviderProcessor
{
    /// <summary>
    /// Each instance does its whole job from the constructor; the dictionaries and the progress
    /// form below hold the state of one run and nothing in this class resets them.
    /// </summary>
    public class ImportExport
    {

        
        /// <summary>
        /// Экспорт/импорт данных в формате XML или из БД
        /// </summary>
        /// <param name="connString">строка соединения с БД SQL Server</param>
        /// <param name="intProvID">
        /// код провайдера. 
        /// 	Если код >= 0, то экспорт данных из БД для данного провайдера
        /// 	Если код = -1, то экспорт данных из XML  из файла на диске
        /// 	Если код < -1, то экспорт данных из XML-файла из Интернета
        /// </param>
        /// <param name="strXMLfile">Имя XML файла</param>
        public ImportExport(string connString, int intProvID, string strXMLfile)
        {

            // These are stored before anything else because later steps read them from fields
            // rather than parameters: PrepareTarifsTablesToSave compares tariff owners with
            // intProviderID, and LoadFromXML parses strXMLFile when no text was supplied.
            connectionString = connString;
            intProviderID = intProvID;
            strXMLFile = strXMLfile;

            // Every mode shares this DataSet; the provider table is loaded into it here, and
            // SaveXML later looks up the exported provider's row in it.
            ds = new DataSet();

            // The connection is opened only for this fill and closed again; FillAllTables and
            // LoadFromXML reopen the same object when they need it.
            connection = new SqlConnection(connectionString);
            connection.Open();
            daProv = new SqlDataAdapter("SELECT * FROM Providers", connection);
            daProv.Fill(ds, "provider");
            connection.Close();


            // Mode selection: -1 imports from the file named by strXMLFile, any value below -1
            // imports downloaded text, and any other value exports that provider. For example, new
            // ImportExport(cs, 7, path) fills the tables for provider 7 and writes them to path.
            if (intProviderID == -1)
            {
                // A missing file is reported in a message box and nothing is imported; no
                // exception reaches the caller.
                if (File.Exists(strXMLFile))
                    LoadXML();
                else
                    MessageBox.Show(string.Format(Resources.FileNotFound, strXMLFile));
            }
            else if (intProviderID < -1)
            {
                // The operator list dialog supplies the download address in loadurl, and the
                // progress dialog then fetches it. Cancelling either dialog, or getting an empty
                // download, ends the constructor without importing anything.
                frmOperatorList frmOperatorSelection = new frmOperatorList();
                if (frmOperatorSelection.ShowDialog() == DialogResult.OK)
                {
                    frmDownloadProgress frmProgress = new frmDownloadProgress(frmOperatorSelection.loadurl);
                  
                    if (frmProgress.ShowDialog() == DialogResult.OK)
                        if (frmProgress.XMLContents.Length > 0)
                            LoadXMLContents(frmProgress.XMLContents);
                }

            }
            else
            {
                // Export path: the tables must be filled before SaveXML, which prunes and writes
                // them. The ID is passed as text because SaveXML compares it with the string form
                // of each provider row's first column.
                FillAllTables(intProviderID);
                SaveXML(strXMLFile, intProviderID.ToString());
            }

            // In the import paths LoadFromXML has already closed the window in its finally block;
            // clearing the field drops the reference in every path.
            pForm = null;

        }


        private string connectionString;

        /// <summary>
        /// When non-empty, LoadFromXML parses this text instead of reading strXMLFile. Only
        /// LoadXMLContents sets it, so the other paths use the file.
        /// </summary>
        private string strXMLContents="";


        /// <summary>
        /// Helper objects for tariff stages and date modifiers: on export each returns a table that
        /// is added to ds, and on import each writes its section from the parsed document using the
        /// import transaction.
        /// </summary>
        private clsTarifStages tarifStages = new Obneren.Services.ProviderProcessor.Tables.clsTarifStages();
        private clsDateModifiers dateModifiers = new Obneren.Services.ProviderProcessor.Tables.clsDateModifiers();

        // отчет о ходе импорта
        private ProgressForm pForm;

        #region progress form
        /// <summary>
        /// Minimal window built in code, with a status label above a progress bar; LoadFromXML sets
        /// the bar to fixed stage values and refreshes the label itself.
        /// </summary>
        private class ProgressForm : Form
        {
            public ProgressBar pb;
            public Label lblStatus;

            public ProgressForm()
            {
                Text = "Import XML";
                // Without a control box the user cannot close the window while the import is
                // running, and TopMost keeps it in front of other windows.
                ControlBox = false;
                ShowIcon = false;
                WindowState = FormWindowState.Normal;
                StartPosition = FormStartPosition.CenterScreen;
                Size = new System.Drawing.Size(293, 86);
                TopMost = true;

                pb = new ProgressBar();
                pb.Size = new System.Drawing.Size(276, 15);
                pb.Location = new System.Drawing.Point(5, 27);
                // The 0 to 100 range covers every stage value written by LoadFromXML and
                // bworker_ProgressChanged; setting Value outside the range would throw from the
                // ProgressBar.
                pb.Minimum = 0;
                pb.Maximum = 100;
                pb.Step = 1;
                pb.Value = 0;
                pb.Parent = this;
                pb.Style = ProgressBarStyle.Continuous;

                lblStatus = new Label();
                lblStatus.Text = "";
                lblStatus.Location = new System.Drawing.Point(5, 8);
                lblStatus.Size = new System.Drawing.Size(276, 15);
                // AutoSize lets the label grow to fit longer status texts taken from the
                // resources.
                lblStatus.AutoSize = true;
                lblStatus.Visible = true;
                lblStatus.Parent = this;
            }
        }
        #endregion


        

        #region Заполнение таблиц
        /// <summary>
        /// The provider table comes from the constructor and the other tables from FillAllTables,
        /// and SaveXML writes all of them. Table names such as zones, tel or tarifsettings become
        /// the element names that LoadFromXML searches for.
        /// </summary>
        public DataSet ds;


        /// <summary>
        /// Holds the ID, Name and Description attributes of the first provider element of the
        /// imported document as strings; only Name and Description are written to the database.
        /// </summary>
        private string[] provider = new string[3];

        /// <summary>
        /// Each dictionary maps an ID found in the XML to the ID the same row received in the
        /// database during import, so later sections can rewrite their foreign keys. For example,
        /// zone 3 in the file inserted as zone 118 gives d_zones[3] = 118. Add throws on a repeated
        /// XML ID.
        /// </summary>
        private Dictionary<int, int> d_zones = new Dictionary<int, int>();
        private Dictionary<int, int> d_tel = new Dictionary<int, int>();
        private Dictionary<int, int> d_tarifs = new Dictionary<int, int>();
        /// <summary>
        /// A value of -2 here marks a setting that was skipped because its tariff mapped to -2;
        /// tariff modifiers pointing at such a setting are skipped as well.
        /// </summary>
        private Dictionary<int, int> d_tarifSettingsID = new Dictionary<int, int>();
        private Dictionary<int, int> d_curencuID = new Dictionary<int, int>();
        private Dictionary<int, int> d_planesID = new Dictionary<int, int>();
        private SortedList<int, bool> dParents = new SortedList<int, bool>();
        /// <summary>
        /// Keys are the ParentID values seen in the tel elements. A flag turns true once a
        /// telephone with that XML ID has been inserted, and InsertTelephone checks this flag
        /// before recursing to a parent.
        /// </summary>
        private SortedList<int, bool> slInsertedParents = new SortedList<int, bool>();

        /// <summary>
        /// The connection is opened and closed around each database phase rather than held open;
        /// FillAllTables creates the adapters below again on each call.
        /// </summary>
        SqlConnection connection;
        SqlDataAdapter daProv;
        SqlDataAdapter daCat;
        SqlDataAdapter daZones;
        SqlDataAdapter daTel;
        SqlDataAdapter daIPNet;
        SqlDataAdapter daCallType;
        SqlDataAdapter daTarifs;
        SqlDataAdapter daTarifSettings;
        SqlDataAdapter daTarifModifiers;
        SqlDataAdapter daCurrency;
        SqlDataAdapter daPlanes;
        SqlDataAdapter daDateModifiers;

        /// <summary>
        /// The provider being exported; PrepareTarifsTablesToSave keeps tariffs owned by it.
        /// </summary>
        int intProviderID;

        /*заполнение таблиц из БД*/

        public void FillAllTables(int ProviderID)
        {
            // Loads the export data for one provider. Zones, telephone codes, IP networks and call
            // type modifiers are filtered by ProviderID. Categories, tariffs, tariff settings,
            // tariff modifiers, currencies and plans are loaded whole, and
            // PrepareTarifsTablesToSave trims them later.
            int providerID = ProviderID;
            intProviderID = ProviderID;
            try
            {
                // Clearing before Fill stops rows from an earlier call from piling up, because
                // SqlDataAdapter.Fill adds rows to an existing table of the same name.
                if (ds.Tables["zones"] != null)
                    ds.Tables["zones"].Clear();

                if (ds.Tables["tel"] != null)
                    ds.Tables["tel"].Clear();

                if (ds.Tables["cat"] != null)
                    ds.Tables["cat"].Clear();

                if (ds.Tables["ip"] != null)
                    ds.Tables["ip"].Clear();

                if (ds.Tables["call"] != null)
                    ds.Tables["call"].Clear();


                connection.Open();
                
                daZones = new SqlDataAdapter("SELECT * FROM Zones WHERE ProviderID=" + providerID.ToString() + " ORDER BY ID", connection);
                daZones.Fill(ds, "zones");

                // Rows come out in ParentID order. InsertTelephone does not depend on that order,
                // because it inserts a missing parent first whichever order the codes arrive in.
                daTel = new SqlDataAdapter("SELECT * FROM Telephones WHERE ProviderID=" + providerID.ToString() + " ORDER BY ParentID", connection);
                daTel.Fill(ds, "tel");

                daCat = new SqlDataAdapter("SELECT * FROM Categories", connection);
                daCat.Fill(ds, "cat");

                daIPNet = new SqlDataAdapter("SELECT * FROM IPNetworks WHERE ProviderID=" + providerID.ToString(), connection);
                daIPNet.Fill(ds, "ip");

                daCallType = new SqlDataAdapter("SELECT * FROM CallTypeModifiers WHERE ProviderID=" + providerID.ToString(), connection);
                daCallType.Fill(ds, "call");

                if (ds.Tables["tarifs"] != null)
                    ds.Tables["tarifs"].Clear();

                if (ds.Tables["tarifsettings"] != null)
                    ds.Tables["tarifsettings"].Clear();

                if (ds.Tables["tarifmod"] != null)
                    ds.Tables["tarifmod"].Clear();

                if (ds.Tables["currency"] != null)
                    ds.Tables["currency"].Clear();

                if (ds.Tables["planes"] != null)
                    ds.Tables["planes"].Clear();


                // There is no provider filter here, so shared tariffs and other providers' tariffs
                // are loaded too, because zones of this provider may use them;
                // PrepareTarifsTablesToSave removes the rest before writing.
                daTarifs = new SqlDataAdapter("SELECT * FROM Tarifs", connection);
                daTarifs.Fill(ds, "tarifs");

                daTarifSettings = new SqlDataAdapter("SELECT * FROM TarifSettings", connection);
                daTarifSettings.Fill(ds, "tarifsettings");

                daTarifModifiers = new SqlDataAdapter("SELECT * FROM TarifModifiers", connection);
                daTarifModifiers.Fill(ds, "tarifmod");

                daCurrency = new SqlDataAdapter("SELECT * FROM CurrencyNames", connection);
                daCurrency.Fill(ds, "currency");

                daPlanes = new SqlDataAdapter("SELECT * FROM Planes", connection);
                daPlanes.Fill(ds, "planes");

                // The helper objects return ready tables that are added to ds, so their rows are
                // written with the rest; the date modifiers are selected for intProviderID. Adding
                // a table whose name is already in ds throws DuplicateNameException, and the catch
                // below reports it.
                ds.Tables.Add(tarifStages.ImportFromObneren(connection));
                ds.Tables.Add(dateModifiers.ImportFromObneren(connection, intProviderID));
           
                
            }
            catch (Exception Ex)
            {
                // On any failure the user sees the message and the method returns normally, so the
                // constructor still goes on to SaveXML with whatever tables were filled.
                MessageBox.Show(string.Format(Resources.ErrorFillTables, Ex.Message));
                return;
            }
            finally
            {
                // This runs on both success and failure, so the connection is closed even after
                // the return in the catch.
                connection.Close();
            }
        }
        #endregion




        /// <summary>
        /// Trims the tariff tables to what the exported provider needs, in dependency order:
        /// tariffs first, then the settings of kept tariffs, then the stages, currencies, plans and
        /// modifiers those settings use. Each later step filters against a table that is already
        /// trimmed, so removing tariff 9 also removes its settings and, through them, their stages
        /// and modifiers.
        /// </summary>
        private void PrepareTarifsTablesToSave()
        {
            List<int> tarifs = new List<int>();

            try
            {
                int ind;
                int tarifID;

                // Column 3 of a zone row is read as its tariff ID; every tariff used by a zone of
                // this provider is collected once.
                foreach (DataRow r in ds.Tables["zones"].Rows)
                {
                    tarifID = Int32.Parse(r[3].ToString());
                    if (tarifs.IndexOf(tarifID) == -1)
                        tarifs.Add(tarifID);
                }

                int c = ds.Tables["tarifs"].Rows.Count - 1;
                // Walking from the last row down keeps RemoveAt from shifting rows that are still
                // to be visited. A tariff stays if column 2 equals the provider ID or a zone uses
                // it. With intProviderID 7, a row owned by provider 5 stays only if its ID is in
                // the zone list. A NULL owner turns into an empty string, so a shared tariff also
                // needs a zone to stay.
                for (int i = c; i >= 0; i--)
                {
                    tarifID = Int32.Parse(ds.Tables["tarifs"].Rows[i][0].ToString());

                    if ((ds.Tables["tarifs"].Rows[i][2].ToString() != intProviderID.ToString()) && (tarifs.IndexOf(tarifID) == -1))
                        ds.Tables["tarifs"].Rows.RemoveAt(i);
                }


                c = ds.Tables["tarifsettings"].Rows.Count - 1;
                for (int i = c; i >= 0; i--)
                {
                    // Column 1 of a setting is its tariff ID; the setting is dropped when no kept
                    // tariff has that ID.
                    if (ds.Tables["tarifs"].Select(string.Format("{0}={1}", "ID", ds.Tables["tarifsettings"].Rows[i][1].ToString())).Length == 0)
                        ds.Tables["tarifsettings"].Rows.RemoveAt(i);

                }

                c = ds.Tables["tarifstages"].Rows.Count - 1;
                for (int i = c; i >= 0; i--)
                {
                    // Column 0 of a stage row is matched against setting IDs, so only stages of
                    // kept settings remain. The table is looked up by the name tarifstages, and if
                    // it is absent the error ends up in the catch.
                    if (ds.Tables["tarifsettings"].Select(string.Format("{0}={1}", "ID", ds.Tables["tarifstages"].Rows[i][0].ToString())).Length == 0)
                        ds.Tables["tarifstages"].Rows.RemoveAt(i);

                }

                c = ds.Tables["currency"].Rows.Count - 1;
                for (int i = c; i >= 0; i--)
                {
                    // A currency stays only if at least one kept setting refers to it through
                    // CurrencyID.
                    if (ds.Tables["tarifsettings"].Select(string.Format("{0}={1}", "CurrencyID", ds.Tables["currency"].Rows[i][0].ToString())).Length == 0)
                        ds.Tables["currency"].Rows.RemoveAt(i);
                }

                c = ds.Tables["planes"].Rows.Count - 1;
                for (int i = c; i >= 0; i--)
                {
                    // The same rule applies to plans, through PlaneID.
                    if (ds.Tables["tarifsettings"].Select(string.Format("{0}={1}", "PlaneID", ds.Tables["planes"].Rows[i][0].ToString())).Length == 0)
                        ds.Tables["planes"].Rows.RemoveAt(i);
                }



                c = ds.Tables["tarifmod"].Rows.Count - 1;
                for (int i = c; i >= 0; i--)
                {
                    // Column 1 of a tariff modifier holds a setting ID, not a tariff ID. This
                    // matches the import, which maps a modifier's TarifID through
                    // d_tarifSettingsID.
                    if (ds.Tables["tarifsettings"].Select(string.Format("{0}={1}", "ID", ds.Tables["tarifmod"].Rows[i][1].ToString())).Length == 0)
                        ds.Tables["tarifmod"].Rows.RemoveAt(i);

                }


            }
            catch (Exception Ex)
            {
                // Errors are only shown; SaveXML carries on and writes the tables in whatever
                // state the pruning left them.
                MessageBox.Show("PrepareTarifsTablesToSave" + Ex.Message);
            }

        }



        private string strXMLFile;
        /*сохранение таблиц в XML файл*/

        public void SaveXML(string fileToSave, string operator_id)
        {
            // Writes a single XML document by hand: a declaration, the impexp root, one provider
            // element built from the matching provider row, and then each other table of ds as
            // serialized by DataTable.WriteXml. File.CreateText creates the file or overwrites an
            // existing one.
            try
            {
                StreamWriter writer = File.CreateText(fileToSave);
                writer.WriteLine("<?xml version=\"1.0\" standalone=\"yes\"?>");
                writer.WriteLine("<impexp>");

                foreach (DataColumn c in ds.Tables["provider"].Columns)
                    c.ColumnMapping = MappingType.Attribute;

                object[] row_Items = new object[5];
                foreach (DataRow r in ds.Tables["provider"].Rows)
                {

                    row_Items = r.ItemArray;

                    // Only the row whose first column matches operator_id is written, so the file
                    // holds at most one provider element, and LoadFromXML reads only the first one
                    // anyway. Name and Description go through SecurityElement.Escape so that
                    // characters such as & or quotes stay valid inside the attribute; the amount
                    // columns are written as they are.
                    if (row_Items[0].ToString() == operator_id)
                        writer.WriteLine("<provider ID=\"{0}\" Name=\"{1}\" Description=\"{2}\" FromAmount=\"{3}\" ToAmount=\"{4}\" />",
                            row_Items[0].ToString(),
                            System.Security.SecurityElement.Escape(row_Items[1].ToString()),
                            System.Security.SecurityElement.Escape(row_Items[2].ToString()),
                            row_Items[3].ToString(),
                            row_Items[4].ToString());
                }


                // Pruning runs before writing and removes rows from ds itself, so afterwards the
                // DataSet no longer holds the full tariff tables.
                PrepareTarifsTablesToSave();

                // Attribute mapping turns each row into one element named after its table, with
                // every column as an attribute. This is the shape LoadFromXML expects when it
                // reads node.Attributes. The blank line only separates the tables in the file.
                foreach (DataTable dt in ds.Tables)
                {
                    if (dt.TableName != "provider")
                    {
                        SetColumnMappingForTable(dt.TableName);
                        WriteTableToStream(dt.TableName, writer);
                        writer.WriteLine("");

                    }
                }

                // The closing root tag has to come last for the file to parse on import, and Close
                // flushes the writer to disk.
                writer.WriteLine("</impexp>");
                writer.Close();
            }
            catch (Exception Ex)
            {
                MessageBox.Show(string.Format(Resources.ErrorSavingXML, Ex.Message));
            }


        }

        FinalDelegate b;
        public event FinalDelegate FinishEvent
        {
            // Synchronized accessors lock the instance, so two threads subscribing at the same
            // time cannot lose a handler in the non-atomic combine on the delegate field.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { b += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { b -= value; }
        }

        public delegate void FinalDelegate();




       
        /*загрузка таблиц из XML файла*/

        public void LoadXML()
        {

            // Imports from the file in strXMLFile, because strXMLContents is still empty at this
            // point. Any exception that escapes LoadFromXML is swallowed here, so the caller gets
            // no signal of failure beyond what LoadFromXML has shown.
            try
            {
                // The form must exist before LoadFromXML runs, because that method shows and
                // updates it directly.
                pForm = new ProgressForm();
                    
                LoadFromXML(connection);
                
            }
            catch (Exception)
            {
            }


        }



        public void LoadXMLContents(string strXMLData)
        {
            // Storing the text first makes LoadFromXML parse it with LoadXml instead of reading a
            // file, and the field keeps the text for every later re-parse during the import.
            strXMLContents = strXMLData;
            try
            {
                pForm = new ProgressForm();

                LoadFromXML(connection);

            }
            catch (Exception)
            {
            }


        }


        /// <summary>
        /// Entry point for a background worker: the connection arrives in e.Argument, and
        /// LoadFromXML casts it back to SqlConnection.
        /// </summary>
        private void bworker_DoWork(object sender, DoWorkEventArgs e)
        {
            LoadFromXML((SqlConnection)e.Argument);
        }


        /// <summary>
        /// Maps progress values to stage captions: 1 provider, 15 zones, 35 telephone codes, 80 IP
        /// networks, 90 modifiers, 100 done. Other values move the bar but leave the text
        /// unchanged. DoEvents lets the label repaint before the handler returns.
        /// </summary>
        private void bworker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (pForm != null)
                pForm.pb.Value = e.ProgressPercentage;

            if (pForm.pb.Value == 1)
            {
                pForm.lblStatus.Text = "Запись провайдера";
                Application.DoEvents();
            }
            if (pForm.pb.Value == 15)
            {
                pForm.lblStatus.Text = "Запись зон";
                Application.DoEvents();
            }
            if (pForm.pb.Value == 35)
            {
                pForm.lblStatus.Text = "Запись телефонных кодов";
                Application.DoEvents();
            }
            if (pForm.pb.Value == 80)
            {
                pForm.lblStatus.Text = "Запись IP-сетей";
                Application.DoEvents();
            }
            if (pForm.pb.Value == 90)
            {
                pForm.lblStatus.Text = "Запись модификаторов";
                Application.DoEvents();
            }
            if (pForm.pb.Value == 100)
            {
                pForm.lblStatus.Text = "Готово";
                Application.DoEvents();
            }
        }


        /// <summary>
        /// Database ID of the provider inserted by the current import. Every provider-owned row is
        /// written with it instead of the provider ID found in the file.
        /// </summary>
        int prov_ID;

        /// <summary>
        /// Document parsed by LoadFromXML. GetTarifID searches it, so it must be loaded before the
        /// first zone is inserted.
        /// </summary>
        XmlDocument xmldoc;
        /// <summary>
        /// получает и, если нет, добавляет новый тариф из БД
        /// </summary>
        /// <param name="TarifIDInXML">ID тарифа в файле XML</param>
        /// <param name="Transaction"></param>
        /// <returns>ID уже существующего тарифа или нового добавленного</returns>
        private int GetTarifID(int TarifIDInXML, SqlTransaction Transaction)
        {
            // Resolves an XML tariff ID to a database tariff ID: first from the d_tarifs cache,
            // then by name among existing tariffs, and last by inserting a new tariff. Shared
            // tariffs are matched among tariffs with a NULL owner, provider tariffs among tariffs
            // of prov_ID. Example: tariff 12 named Local with a ProviderID, when prov_ID is 57, is
            // searched with Name='Local' AND ProviderID=57. If nothing matches, the new identity,
            // say 140, is cached as d_tarifs[12] = 140.
            int result;

            if (d_tarifs.TryGetValue(TarifIDInXML, out result))
                return result;
            else
            {
                XmlNodeList xmlTarifs = xmldoc.GetElementsByTagName("tarifs");
                if (xmlTarifs == null)
                    return 1;

                int? ProviderID=null;
                string sTarifName="";
                // Finds the tariff element with the requested ID. If none matches, the name stays
                // empty and the tariff is treated as shared. The ProviderID attribute only tells
                // shared tariffs from provider-owned ones; its number is never written.
                foreach (XmlNode tarif in xmlTarifs)
                {
                    if (Int32.Parse(tarif.Attributes["ID"].Value) == TarifIDInXML)
                    {
                        sTarifName=tarif.Attributes["Name"].Value;
                        if (tarif.Attributes["ProviderID"] == null)
                            break;

                        ProviderID=Int32.Parse(tarif.Attributes["ProviderID"].Value);
                        
                        break;
                    }
                }


                // The owner condition is built into the SQL text: = prov_ID for a provider tariff
                // and IS NULL for a shared one, because comparing with = NULL never matches in
                // SQL.
                SqlCommand cmdByName = new SqlCommand(@"SELECT 
                                 TOP 1 
                                 @id=ID FROM Tarifs 
                             WHERE 
                                 Name=@tarifname 
                                 AND ProviderID " + (ProviderID.HasValue ? "=" + prov_ID.ToString() : "IS NULL"), connection);
                // Every command must join the import transaction; ADO.NET refuses to run a command
                // without it on a connection that has a pending local transaction.
                cmdByName.Transaction = Transaction;
            
                cmdByName.Parameters.Add(new SqlParameter("@tarifname", SqlDbType.VarChar, 150)).Value = sTarifName;

                cmdByName.Parameters.Add(new SqlParameter("@id", SqlDbType.Int)).Direction = ParameterDirection.Output;

                cmdByName.ExecuteNonQuery();

                // The output parameter stays DBNull when no row matched, and that case becomes 0,
                // meaning not found.
                if (cmdByName.Parameters["@id"].Value != System.DBNull.Value)
                    result = Int32.Parse(cmdByName.Parameters["@id"].Value.ToString());
                else
                    result = 0;

                if (result == 0)
                {
                    // @@IDENTITY returns the last identity generated on this connection, and the
                    // code reads it back through @id.
                    SqlCommand cmd_AddTarif = new SqlCommand(@"INSERT INTO Tarifs (Name, ProviderID) 
                                              VALUES (@name,@providerid) SELECT @id=@@IDENTITY", connection);
                    cmd_AddTarif.Transaction = Transaction;
                    cmd_AddTarif.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 150)).Value = sTarifName;
                    cmd_AddTarif.Parameters.Add(new SqlParameter("@providerid", SqlDbType.Int)).Value =System.DBNull.Value;
                    if (ProviderID.HasValue)
                        cmd_AddTarif.Parameters["@providerid"].Value=prov_ID;

                    cmd_AddTarif.Parameters.Add(new SqlParameter("@id", SqlDbType.Int)).Direction = ParameterDirection.Output;

                    cmd_AddTarif.ExecuteNonQuery();
                    result = Int32.Parse(cmd_AddTarif.Parameters["@id"].Value.ToString());
                    // Caching the new ID lets later zones with the same XML tariff reuse it
                    // without another query or insert.
                    d_tarifs.Add(TarifIDInXML, result);

                    return result;
                }
                else
                {
                    d_tarifs.Add(TarifIDInXML, result);
                    return result;
                }
            }


        }


        /// <summary>
        /// Загружает таблицы в XML формате в базы SQL Server
        /// </summary>
        /// <param name="_connection">
        /// При вызове через класс BackgroundWorker можно ф-ции
        /// parameters передается подключение к БД
        /// </param>
        private void LoadFromXML(object _connection)
        {

        

            // Writes the whole document into the database inside one transaction, section by
            // section in a fixed order: provider, zones (creating tariffs on demand), provider
            // tariffs, currencies, plans, tariff settings and stages, tariff modifiers, telephone
            // codes, IP networks, call type modifiers and date modifiers. The order matters
            // because each section replaces XML IDs with database IDs from the dictionaries filled
            // by earlier sections. Exceptions that reach the outer catch roll back everything;
            // otherwise the finally block commits.
            int result = 0;
            SqlCommand add;
            SqlParameter param;

            SqlTransaction t = null;

                    
        


            try
            {


                // Show is not modal, so the import continues on this thread while the window is
                // visible; the Refresh and DoEvents calls below let it repaint between sections.
                pForm.Show();

                pForm.pb.Value = 1;
                pForm.lblStatus.Text = Resources.WriteProviderTag;
                pForm.lblStatus.Refresh();

                xmldoc = new XmlDocument();
                // With no resolver set, the parser does not fetch external DTDs or entities named
                // in the document.
                xmldoc.XmlResolver = null;
                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);

                // Only the first provider element is used. Without one, the provider array keeps
                // its previous values, which are null on a first run.
                XmlNodeList xmlProviders = xmldoc.GetElementsByTagName("provider");

                if (xmlProviders[0] != null)
                {
                    provider[0] = xmlProviders[0].Attributes["ID"].Value;
                    provider[1] = xmlProviders[0].Attributes["Name"].Value;
                    provider[2] = xmlProviders[0].Attributes["Description"].Value;
                }

                ((SqlConnection)_connection).Open();
                // The connection passed in is the one opened here, while the commands below use
                // the connection field; in the calls made from LoadXML and LoadXMLContents both
                // refer to the same object.
                t = ((SqlConnection)_connection).BeginTransaction();
                
                // The provider always gets a new row, and its new identity becomes prov_ID for
                // every later section.
                add = new SqlCommand("INSERT INTO Providers (Name,Description) VALUES (@name,@descr) SELECT @Ident=@@IDENTITY", connection);
                param = new SqlParameter("@name", SqlDbType.VarChar, 100);
                param.Value = provider[1];
                add.Parameters.Add(param);
                param = new SqlParameter("@descr", SqlDbType.VarChar, 200);
                param.Value = provider[2];
                add.Parameters.Add(param);
                param = new SqlParameter("@Ident", SqlDbType.Int);
                param.Direction = ParameterDirection.Output;
                add.Parameters.Add(param);
                add.Transaction = t;
                // If no row was inserted the method returns at once; the finally block still runs,
                // closes the window and commits the transaction.
                if (add.ExecuteNonQuery() < 1)
                {
                    MessageBox.Show(Resources.CannotWriteToDB);
                    return;
                }

                pForm.pb.Value = 15;
                pForm.Text = Resources.WriteTarifs;
                pForm.lblStatus.Text = Resources.WriteTarifs;
                Application.DoEvents();

                // @Ident is an Int parameter, so its value unboxes directly to int.
                prov_ID = (int)add.Parameters["@Ident"].Value;

                /*
                 * запись зон
                 */

                XmlNodeList xmlZones;


                // Zones have their own catch. An error here, such as a repeated zone ID making
                // d_zones.Add throw, is shown and the remaining zones are skipped, but the
                // transaction carries on and is still committed.
                try
                {
                    add = new SqlCommand(@"INSERT INTO Zones (ProviderID,Name,TarifID,TypeID) 
                                         VALUES (@providerid,@name,@tarifid,@typeid) 
                                  SELECT @id=@@IDENTITY", connection);

                    add.Transaction = t;

                    add.Parameters.Add(new SqlParameter("@providerid", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar));
                    add.Parameters.Add(new SqlParameter("@tarifid", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@typeid", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@id", SqlDbType.Int)).Direction = ParameterDirection.Output;


                    // The document is parsed again from the same source before most sections. The
                    // content is the same, so node lists and IDs match those seen earlier.
                    if (strXMLContents.Length > 0)
                        xmldoc.LoadXml(strXMLContents);
                    else
                        xmldoc.Load(strXMLFile);

                    xmlZones = xmldoc.GetElementsByTagName("zones");
                    foreach (XmlNode node in xmlZones)
                    {
                        add.Parameters["@providerid"].Value = prov_ID;
                        add.Parameters["@name"].Value = node.Attributes["Name"].Value;
                        // The zone's tariff goes through GetTarifID, which may insert a tariff
                        // within the same transaction.
                        add.Parameters["@tarifid"].Value = GetTarifID(int.Parse(node.Attributes["TarifID"].Value), t);
                        add.Parameters["@typeid"].Value = node.Attributes["TypeID"].Value;
                        add.ExecuteNonQuery();

                        // Maps the zone's XML ID to its new database ID for the telephone codes
                        // and IP networks inserted later.
                        d_zones.Add(Convert.ToInt32(node.Attributes["ID"].Value), Convert.ToInt32(add.Parameters["@id"].Value));
                    }
                }
                catch (Exception Ex)
                {
                    MessageBox.Show("Error inserting zones: " + Ex.Message);
                }



                /*запись тарифов*/

                int t_result;
                string strProviderID = "";
                string strTarifName = "";
                string strTarifID = "";

                XmlNodeList xml_tarifs;

                // Second tariff pass: tariffs with a ProviderID attribute that no zone has mapped
                // yet are created for the new provider. Shared tariffs that no zone uses are not
                // handled here and stay out of d_tarifs.
                add = new SqlCommand(@"INSERT INTO Tarifs (Name, ProviderID) VALUES (@name,@provID) SELECT @Ident=@@IDENTITY", connection);
                add.Parameters.Add(new SqlParameter("@provID", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 150));
                add.Parameters.Add(new SqlParameter("@Ident", SqlDbType.Int));
                add.Parameters["@Ident"].Direction = ParameterDirection.Output;
                add.Transaction = t;
                xml_tarifs = xmldoc.GetElementsByTagName("tarifs");
                foreach (XmlNode tarif in xml_tarifs)
                {
                    if (tarif.Attributes["ProviderID"] != null)
                    {
                        strProviderID = tarif.Attributes["ProviderID"].Value;
                        strTarifName = tarif.Attributes["Name"].Value;
                        strTarifID = tarif.Attributes["ID"].Value;
                        if (!d_tarifs.ContainsKey(Convert.ToInt32(strTarifID)))
                        {
                            add.Parameters["@provID"].Value = prov_ID;
                            add.Parameters["@name"].Value = strTarifName;
                            add.ExecuteNonQuery();
                            // A new tariff is mapped only when an identity came back.
                            if (add.Parameters["@Ident"].Value != System.DBNull.Value)
                                d_tarifs.Add(int.Parse(strTarifID), int.Parse(add.Parameters["@Ident"].Value.ToString()));
                        }
                    }
                }

             
                /*                запись валюты                    */
                add = sqlDB.GetCommand("ab_mc_currencyadd", connection, t, true);

                // The currency insert uses the stored procedure command from sqlDB.GetCommand. The
                // code fills @name, @description and, when declared, @code, and reads the new ID
                // from @RETURN_VALUE.
                add.Transaction = t;



                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);


                XmlNodeList xmlCurency = xmldoc.GetElementsByTagName("currency");
                
                // One query returns both the number of currencies with this name and the largest
                // such ID, so a name already present is reused instead of being inserted again.
                SqlCommand cmdCurrency = new SqlCommand("SELECT @ret=count(ID),@retID=max(ID) FROM CurrencyNames WHERE Name=@name", connection); 
                cmdCurrency.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar));
                cmdCurrency.Parameters.Add(new SqlParameter("@ret", SqlDbType.Int));
                cmdCurrency.Parameters["@ret"].Direction = ParameterDirection.Output;
                cmdCurrency.Parameters.Add(new SqlParameter("@retID", SqlDbType.Int));
                cmdCurrency.Parameters["@retID"].Direction = ParameterDirection.Output;
                cmdCurrency.Transaction = t;

                foreach (XmlNode node in xmlCurency)
                {
                    cmdCurrency.Parameters["@name"].Value = node.Attributes["Name"].Value;
                    cmdCurrency.ExecuteNonQuery();
                    // Example: currency 2 named USD in the file, with USD rows 4 and 9 in the
                    // database, gives a count of 2 and d_curencuID[2] = 9. With a count of 0, a
                    // new row is inserted and its returned ID is mapped.
                    if (Convert.ToInt32(cmdCurrency.Parameters["@ret"].Value) == 0)
                    {
                        add.Parameters["@name"].Value = node.Attributes["Name"].Value;
                        add.Parameters["@description"].Value = node.Attributes["Description"].Value;
                        // @code is set only when the procedure declares it; a missing Code
                        // attribute becomes an empty string.
                        if (add.Parameters.Contains("@code"))
                        {
                            if (node.Attributes["Code"] != null)
                                add.Parameters["@code"].Value = node.Attributes["Code"].Value;
                            else
                                add.Parameters["@code"].Value = "";
                        }

                        add.ExecuteNonQuery();
                        //включение в ассоциативный список валют
                        d_curencuID.Add(Convert.ToInt32(node.Attributes["ID"].Value), Convert.ToInt32(add.Parameters["@RETURN_VALUE"].Value));
                        result++;
                    }
                    else
                        d_curencuID.Add(Convert.ToInt32(node.Attributes["ID"].Value), Convert.ToInt32(cmdCurrency.Parameters["@retID"].Value)); 
                }

                // result counts the rows inserted in a section and is reset before the next one.
                result = 0;


              


                /*                запись планов                       */

                add = new SqlCommand(@"INSERT INTO Planes (Name,Description,Active) VALUES (@name,@desc,@activ) SELECT @Ident=@@IDENTITY ", connection);
                add.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar, 50));
                add.Parameters.Add(new SqlParameter("@desc", SqlDbType.VarChar, 200));
                add.Parameters.Add(new SqlParameter("@activ", SqlDbType.Bit));
                param = new SqlParameter("@Ident", SqlDbType.Int);
                param.Direction = ParameterDirection.Output;
                add.Parameters.Add(param);
                add.Transaction = t;


                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);

                XmlNodeList xmlPlanes = xmldoc.GetElementsByTagName("planes");

                // Plans follow the currency pattern: an existing plan with the same name is reused
                // through its largest ID; otherwise a row is inserted and its identity is mapped.
                SqlCommand cmdPlanes = new SqlCommand("SELECT @ret=count(ID),@retID=max(ID) FROM Planes WHERE Name=@name", connection);
                cmdPlanes.Parameters.Add(new SqlParameter("@name", SqlDbType.VarChar));
                cmdPlanes.Parameters.Add(new SqlParameter("@ret", SqlDbType.Int));
                cmdPlanes.Parameters["@ret"].Direction = ParameterDirection.Output;
                cmdPlanes.Parameters.Add(new SqlParameter("@retID", SqlDbType.Int));
                cmdPlanes.Parameters["@retID"].Direction = ParameterDirection.Output;
                cmdPlanes.Transaction = t;
                foreach (XmlNode node in xmlPlanes)
                {
                    cmdPlanes.Parameters["@name"].Value = node.Attributes["Name"].Value;
                    cmdPlanes.ExecuteNonQuery();
                    if (Convert.ToInt32(cmdPlanes.Parameters["@ret"].Value) == 0)
                    {
                        add.Parameters["@name"].Value = node.Attributes["Name"].Value;
                        add.Parameters["@desc"].Value = node.Attributes["Description"].Value;
                        add.Parameters["@activ"].Value = node.Attributes["Active"].Value;
                        add.ExecuteNonQuery();
                        d_planesID.Add(Convert.ToInt32(node.Attributes["ID"].Value), Convert.ToInt32(add.Parameters["@Ident"].Value));
                        result++;
                    }
                    else
                        d_planesID.Add(Convert.ToInt32(node.Attributes["ID"].Value), Convert.ToInt32(cmdPlanes.Parameters["@retID"].Value));
                }


                result = 0;

                /*запись настроек тарифов для провайдера*/

                XmlNodeList xmlTS;
                // The batch first looks for a setting with the same tariff, plan and date and
                // reuses its ID; only when none exists does it insert one. Either way @id returns
                // the setting's database ID. SET @id=NULL makes sure a SELECT that finds nothing
                // cannot leave an older value in @id.
                add = new SqlCommand(@"SET @id=NULL
                                      SELECT @id=ID FROM TarifSettings WHERE TarifId= @tarifid AND PlaneID=@planeid AND RecDate=@recdate
                                      IF @id IS NULL BEGIN
                                      INSERT INTO TarifSettings 
                                                (TarifID, PlaneID, RecDate,CurrencyID)
                                      VALUES ( @tarifid, @planeid, @recdate, @currID) 
                                      SELECT @id=@@IDENTITY
                                      END", connection);
                add.Transaction = t;
                add.Parameters.Add(new SqlParameter("@tarifid", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@planeid", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@recdate", SqlDbType.DateTime));
                add.Parameters.Add(new SqlParameter("@currID", SqlDbType.Int));
                SqlParameterCollection paramCollection = add.Parameters;
                SqlParameter paramIdValue = new SqlParameter("@id", SqlDbType.Int);
                paramIdValue.Direction = ParameterDirection.Output;
                paramCollection.Add(paramIdValue);
                // Stored procedure that receives the detailed pricing fields for the setting whose
                // ID is placed in @id.
                SqlCommand cmdTrSet = sqlDB.GetCommand("ab_mc_tarifsettingssave", connection, t, true);

                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);


                xmlTS = xmldoc.GetElementsByTagName("tarifsettings");
                int iPlaneID;
                // The file stores decimals with a dot. Replacing the dot with the current
                // culture's separator lets Convert.ToDecimal, which parses with the current
                // culture, read them. Under a culture with a comma separator, 1.25 becomes 1,25
                // and parses as 1.25.
                string decSep = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator;
                foreach (XmlNode tarifsetting in xmlTS)
                {
                    // The variable named iPlaneID is reused for three lookups: the tariff, plan
                    // and currency IDs. A missing key leaves 0 from TryGetValue, so an unmapped
                    // tariff, plan or currency is written as 0; only a mapped value of -2 makes
                    // the code skip the setting.
                    d_tarifs.TryGetValue(Convert.ToInt32(tarifsetting.Attributes["TarifID"].Value), out iPlaneID);
                    if (iPlaneID != -2)
                    {
                        add.Parameters["@tarifid"].Value = iPlaneID;
                        d_planesID.TryGetValue(Convert.ToInt32(tarifsetting.Attributes["PlaneID"].Value), out iPlaneID);
                        add.Parameters["@planeid"].Value = iPlaneID;
                        add.Parameters["@recdate"].Value = tarifsetting.Attributes["RecDate"].Value;
                        d_curencuID.TryGetValue(Convert.ToInt32(tarifsetting.Attributes["CurrencyID"].Value), out iPlaneID);
                        add.Parameters["@currID"].Value = iPlaneID;

                        add.ExecuteNonQuery();
                        if (add.Parameters["@id"].Value != System.DBNull.Value)
                        {

                            // Maps the XML setting ID for the tariff stages and tariff modifiers
                            // written later.
                            d_tarifSettingsID.Add(Convert.ToInt32(tarifsetting.Attributes["ID"].Value), Convert.ToInt32(add.Parameters["@id"].Value));


                            cmdTrSet.Parameters["@id"].Value = Convert.ToInt32(add.Parameters["@id"].Value);


                            string _s = tarifsetting.Attributes["Tarif"].Value.Replace(".", decSep);
                            SqlMoney curr = new SqlMoney(Convert.ToDecimal(_s));

                            cmdTrSet.Parameters["@tarif"].Value = new SqlMoney(Convert.ToDecimal(tarifsetting.Attributes["Tarif"].Value.Replace(".", decSep)));
                            cmdTrSet.Parameters["@roundto"].Value = tarifsetting.Attributes["RoundTo"].Value;
                            cmdTrSet.Parameters["@freeseconds"].Value = tarifsetting.Attributes["FreeSeconds"].Value;
                            cmdTrSet.Parameters["@substractseconds"].Value = tarifsetting.Attributes["SubstractSeconds"].Value;
                            cmdTrSet.Parameters["@roundcostto"].Value = tarifsetting.Attributes["RoundCostTo"].Value;
                            cmdTrSet.Parameters["@connectioncostbefore"].Value = Convert.ToDecimal(tarifsetting.Attributes["ConnectionCostBefore"].Value.Replace(".", decSep));
                            cmdTrSet.Parameters["@connectioncostafter"].Value = Convert.ToDecimal(tarifsetting.Attributes["ConnectionCostAfter"].Value.Replace(".", decSep));
                            cmdTrSet.Parameters["@connectioncostbound"].Value = Convert.ToDecimal(tarifsetting.Attributes["ConnectionCostBound"].Value.Replace(".", decSep));
                            cmdTrSet.Parameters["@rounddurationdown"].Value = tarifsetting.Attributes["RoundDurationDown"].Value;
                            cmdTrSet.Parameters["@roundcostdown"].Value = tarifsetting.Attributes["RoundCostDown"].Value;
                            cmdTrSet.Parameters["@roundfirstminute"].Value = tarifsetting.Attributes["RoundFirstMinute"].Value;

                            // The optional account fields are set only for parameters the
                            // procedure declares; a missing AccountsDNs attribute defaults to
                            // false.
                            if (cmdTrSet.Parameters.Contains("@noaccounts"))
                                cmdTrSet.Parameters["@noaccounts"].Value = tarifsetting.Attributes["NoAccounts"].Value;
                            if (cmdTrSet.Parameters.Contains("@accountsdescription"))
                                cmdTrSet.Parameters["@accountsdescription"].Value = tarifsetting.Attributes["AccountsDescription"].Value;
                            if (cmdTrSet.Parameters.Contains("@accountsdns"))
                            {
                                if (tarifsetting.Attributes["AccountsDNs"] != null)
                                    cmdTrSet.Parameters["@accountsdns"].Value = tarifsetting.Attributes["AccountsDNs"].Value;
                                else
                                    cmdTrSet.Parameters["@accountsdns"].Value = false;
                            }

                            // A failure of the detail procedure is ignored: the setting row and
                            // its mapping stay, and the loop moves on to the next setting.
                            try
                            {
                                cmdTrSet.ExecuteNonQuery();
                            }
                            catch (Exception)
                            {

                            }


                        }

                        result++;
                    }
                    else
                        if (!d_tarifSettingsID.ContainsKey(Convert.ToInt32(tarifsetting.Attributes["ID"].Value)))
                            d_tarifSettingsID.Add(Convert.ToInt32(tarifsetting.Attributes["ID"].Value), -2);

                }

                result = 0;

        

                // The helper object writes the tariff stages using the settings map, so this call
                // has to come after the settings loop.
                tarifStages.ExportToObneren(connection, t, d_tarifSettingsID, xmldoc);


                /*запись TarifModifiers*/
                pForm.lblStatus.Text = "Запись TarifModifiers";

                add = new SqlCommand(@"INSERT INTO TarifModifiers (TarifID, DayType, TimeFrom, TimeTo, Tarif) VALUES ( @tarID, @dayType, @timeFrom, @timeTo, @tarif) ", connection);
                add.Parameters.Add(new SqlParameter("@tarID", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@dayType", SqlDbType.TinyInt));
                add.Parameters.Add(new SqlParameter("@timeFrom", SqlDbType.TinyInt));
                add.Parameters.Add(new SqlParameter("@timeTo", SqlDbType.TinyInt));
                add.Parameters.Add(new SqlParameter("@tarif", SqlDbType.Money));
                add.Transaction = t;

                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);

                XmlNodeList xmlTM = xmldoc.GetElementsByTagName("tarifmod");
                foreach (XmlNode tarifmodifier in xmlTM)
                {
                    // In the file, a modifier's TarifID is a setting ID, so it is translated
                    // through d_tarifSettingsID. An unknown ID gives 0, and -2 skips the row.
                    d_tarifSettingsID.TryGetValue(Convert.ToInt32(tarifmodifier.Attributes["TarifID"].Value), out t_result);
                    if (t_result != -2)
                    {

                        add.Parameters["@tarID"].Value = t_result;
                        add.Parameters["@dayType"].Value = tarifmodifier.Attributes["DayType"].Value;
                        add.Parameters["@timeFrom"].Value = tarifmodifier.Attributes["TimeFrom"].Value;
                        add.Parameters["@timeTo"].Value = tarifmodifier.Attributes["TimeTo"].Value;
                        // Uses the same dot-to-separator conversion as the tariff settings.
                        add.Parameters["@tarif"].Value = Convert.ToDecimal(tarifmodifier.Attributes["Tarif"].Value.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator));
                        add.ExecuteNonQuery();
                        result++;
                    }

                }

                result = 0;

                pForm.pb.Value = 35;
                pForm.Text = Resources.WriteTelephones;
                pForm.lblStatus.Text = Resources.WriteTelephones;
                pForm.lblStatus.Refresh();
                Application.DoEvents();
                /*запись телефонов*/
                add = new SqlCommand("INSERT INTO Telephones (ProviderID,Code,CodeLength,Description,ZoneID,CategoryID,ParentID,EditDate,CallType) VALUES (@prID,@code,@cLength,@descr,@zoneId,@catId,@parentId,@EditDate,@CallType) SELECT @Ident=@@IDENTITY", connection);
                add.Parameters.Add(new SqlParameter("@prID", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@code", SqlDbType.VarChar, 60));
                add.Parameters.Add(new SqlParameter("@cLength", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@descr", SqlDbType.VarChar, 200));
                add.Parameters.Add(new SqlParameter("@zoneId", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@catId", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@parentId", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@EditDate", SqlDbType.DateTime));
                add.Parameters.Add(new SqlParameter("@CallType", SqlDbType.Int));
                param = new SqlParameter("@Ident", SqlDbType.Int);
                param.Direction = ParameterDirection.Output;
                add.Parameters.Add(param);
                add.Transaction = t;


                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);


                XmlNodeList xmlTel = xmldoc.GetElementsByTagName("tel");



                int ParentID, TelephoneID;

                // First pass: registers every ParentID that occurs, each marked as not yet
                // inserted, so InsertTelephone can index slInsertedParents without hitting a
                // missing key. The root marker 0 is registered too when it appears.
                foreach (XmlNode tel in xmlTel)
                {
                    ParentID = Convert.ToInt32(tel.Attributes["ParentID"].Value);

                    if (!slInsertedParents.ContainsKey(ParentID))
                        slInsertedParents.Add(ParentID, false);
                }

                //Добавляем телефоны вместе с их родителями
                foreach (XmlNode tel in xmlTel)
                {
                    // Codes that were already inserted as a parent are skipped. Each call gets a
                    // clone of the command, so parameter values set at one recursion level do not
                    // overwrite those of another.
                    TelephoneID = Convert.ToInt32(tel.Attributes["ID"].Value);
                    if (!d_tel.ContainsKey(TelephoneID))
                        InsertTelephone(TelephoneID, add.Clone(), xmlTel);
                }

                pForm.pb.Value = 80;
                pForm.Text = Resources.WriteIPNetworks;
                pForm.lblStatus.Text = Resources.WriteIPNetworks;
                pForm.lblStatus.Refresh();

                /*запись ip-сетей*/

                if (strXMLContents.Length > 0 || File.Exists(strXMLFile))
                {
                    // IP networks keep their category IDs from the file; only the zone goes
                    // through d_zones, and it becomes 0 when the zone was not mapped.
                    add = new SqlCommand("INSERT INTO IPNetworks (Network,Mask,IPFrom,IPTo,CategoryID,ZoneID,ProviderID,Description) VALUES (@net,@mask,@ipfrom,@ipto,@catId,@zoneId,@provId,@descr) ", connection);
                    add.Parameters.Add(new SqlParameter("@net", SqlDbType.VarChar, 50));
                    add.Parameters.Add(new SqlParameter("@mask", SqlDbType.NVarChar, 50));
                    add.Parameters.Add(new SqlParameter("@ipfrom", SqlDbType.BigInt));
                    add.Parameters.Add(new SqlParameter("@ipto", SqlDbType.BigInt));
                    add.Parameters.Add(new SqlParameter("@catId", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@zoneId", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@provId", SqlDbType.Int));
                    add.Parameters.Add(new SqlParameter("@descr", SqlDbType.VarChar, 200));
                    add.Transaction = t;

                    if (strXMLContents.Length > 0)
                        xmldoc.LoadXml(strXMLContents);
                    else
                        xmldoc.Load(strXMLFile);

                    XmlNodeList xmlIP = xmldoc.GetElementsByTagName("ip");
                    foreach (XmlNode node in xmlIP)
                    {
                        add.Parameters["@net"].Value = node.Attributes["Network"].Value;
                        add.Parameters["@mask"].Value = node.Attributes["Mask"].Value;
                        add.Parameters["@ipfrom"].Value = node.Attributes["IPFrom"].Value;
                        add.Parameters["@ipto"].Value = node.Attributes["IPTo"].Value;
                        add.Parameters["@catId"].Value = node.Attributes["CategoryID"].Value;
                        // result is reused as the out target here, so it holds the mapped zone of
                        // the current row.
                        d_zones.TryGetValue(Convert.ToInt32(node.Attributes["ZoneID"].Value), out  result);
                        add.Parameters["@zoneId"].Value = result;
                        add.Parameters["@provId"].Value = prov_ID;
                        add.Parameters["@descr"].Value = node.Attributes["Description"].Value;
                        add.ExecuteNonQuery();

                    }
                }


                pForm.pb.Value = 90;
                pForm.lblStatus.Refresh();
                /*запись CallType*/
                add = new SqlCommand("INSERT INTO CallTypeModifiers (ProviderID,Code,Description,CodeLength,CallType) VALUES (@provId,@code,@descr,@clen,@ctype) ", connection);
                // Call type modifiers need no ID mapping beyond the new provider ID.
                add.Parameters.Add(new SqlParameter("@provId", SqlDbType.Int));
                add.Parameters.Add(new SqlParameter("@code", SqlDbType.VarChar, 50));
                add.Parameters.Add(new SqlParameter("@descr", SqlDbType.VarChar, 100));
                add.Parameters.Add(new SqlParameter("@clen", SqlDbType.Int, 4));
                add.Parameters.Add(new SqlParameter("@ctype", SqlDbType.Int, 4));
                add.Transaction = t;

                if (strXMLContents.Length > 0)
                    xmldoc.LoadXml(strXMLContents);
                else
                    xmldoc.Load(strXMLFile);

                XmlNodeList xmlCall = xmldoc.GetElementsByTagName("call");
                foreach (XmlNode node in xmlCall)
                {
                    add.Parameters["@provId"].Value = prov_ID;
                    add.Parameters["@code"].Value = node.Attributes["Code"].Value;
                    add.Parameters["@descr"].Value = node.Attributes["Description"].Value;
                    add.Parameters["@clen"].Value = node.Attributes["CodeLength"].Value;
                    add.Parameters["@ctype"].Value = node.Attributes["CallType"].Value;
                    add.ExecuteNonQuery();
                }

                pForm.pb.Value = 96;
                pForm.Text = Resources.WriteDayModifiers;
                pForm.lblStatus.Text = Resources.WriteDayModifiers;
                pForm.lblStatus.Refresh();

                // The helper object writes the date modifiers last, for the new provider and
                // within the same transaction.
                dateModifiers.ExportToObneren(connection, t,prov_ID, xmldoc);
            }

            catch (Exception Ex)
            {
                // The status text still names the section that was running, which tells the user
                // where the failure happened.
                MessageBox.Show(string.Format(Resources.ErrorSaveDBMessage, pForm.lblStatus.Text, Ex.Message, Ex.StackTrace));
                pForm.lblStatus.Text = Resources.ErrorRollbackMessage;
                pForm.lblStatus.Refresh();

                // The pause keeps the rollback message readable before the window changes again.
                Thread.Sleep(2300);

                if (t != null)
                {
                    // Clearing t after the rollback stops the finally block from committing.
                    t.Rollback();
                    t = null;
                }

            }

            finally
            {

                // This runs after success, after the early return and after a rollback alike, so
                // the done text appears in every case.
                pForm.pb.Value = 100;
                pForm.lblStatus.Text = Resources.DoneMessage;
                pForm.lblStatus.Refresh();

                Thread.Sleep(1000);
                pForm.Close();
                // The transaction is committed only here, after the window has closed, and only
                // when no rollback has cleared t.
                if (t != null)
                    t.Commit();

                ((SqlConnection)_connection).Close();
            }

        }



        /// <summary>
        /// Рекурсивная функция вставки телефонов в БД
        /// </summary>
        /// <param name="TelephoneID">
        /// ID телефонного кода в файле XML
        /// </param>
        /// <param name="insert">
        /// Объект SqlCommand для выполнения вставки (передается путем клонирования родительского объекта)
        /// </param>
        /// <param name="xmlTelephones">
        /// объект со списком телефонных кодов. 
        /// Нужен для определения корректных параметров вставки
        /// </param>
        private void InsertTelephone(int TelephoneID, SqlCommand insert, XmlNodeList xmlTelephones)
        {
            // Inserts the telephone code with the given XML ID, first making sure its parent is in
            // the database so the child's ParentID can be translated. It scans the whole list for
            // the node on each call. Example: code 10 has parent 4, and code 4 has parent 0.
            // Handling 10 first recurses to 4, inserts it with parent 0, records d_tel[4] = 501,
            // and then inserts 10 with parent 501. When the outer loop later reaches 4, it is
            // already mapped and is skipped.
            int TelephoneIDInXML, ParentIDInXML, ParentIDinDB, ZoneIdInDB;

            foreach (XmlNode node in xmlTelephones)
            {
                TelephoneIDInXML = Convert.ToInt32(node.Attributes["ID"].Value);

                if (TelephoneIDInXML == TelephoneID)
                {

                    ParentIDInXML = Convert.ToInt32(node.Attributes["ParentID"].Value);
                    // The code recurses only for a nonzero parent that is not yet flagged as
                    // inserted. If a parent ID has no matching node, the recursive call finds
                    // nothing and returns.
                    if (!slInsertedParents[ParentIDInXML] && ParentIDInXML != 0)
                        InsertTelephone(ParentIDInXML, insert.Clone(),xmlTelephones);


                    // Errors while filling the parameters are swallowed, so the insert below runs
                    // with whatever values were set; any resulting error surfaces from
                    // ExecuteNonQuery.
                    try
                    {
                        d_zones.TryGetValue(Convert.ToInt32(node.Attributes["ZoneID"].Value), out ZoneIdInDB);

                        insert.Parameters["@zoneId"].Value = ZoneIdInDB;
                        insert.Parameters["@prID"].Value = prov_ID;
                        insert.Parameters["@code"].Value = node.Attributes["Code"].Value;
                        insert.Parameters["@cLength"].Value = node.Attributes["CodeLength"].Value;
                        insert.Parameters["@descr"].Value = node.Attributes["Description"].Value;
                        insert.Parameters["@catId"].Value = node.Attributes["CategoryID"].Value;

                        // Files without EditDate get the current time, and files without CallType
                        // get -1.
                        if (node.Attributes["EditDate"] != null)
                            insert.Parameters["@EditDate"].Value = node.Attributes["EditDate"].Value;
                        else
                            insert.Parameters["@EditDate"].Value = System.DateTime.Now;

                        if (node.Attributes["CallType"] != null)
                            insert.Parameters["@CallType"].Value = node.Attributes["CallType"].Value;
                        else
                            insert.Parameters["@CallType"].Value = -1;

                    }
                    catch (Exception)
                    {

                    }

                    // ParentID 0 marks a root and is stored as 0. Other parents are translated,
                    // and become 0 if the parent was never inserted.
                    if (ParentIDInXML == 0)
                        insert.Parameters["@parentId"].Value = 0;
                    else
                    {
                        d_tel.TryGetValue(ParentIDInXML, out ParentIDinDB);
                        insert.Parameters["@parentId"].Value = ParentIDinDB;
                    }

                    insert.ExecuteNonQuery();

                    // The check keeps the first database ID as the mapping for its children.
                    if (!d_tel.ContainsKey(TelephoneIDInXML))
                        d_tel.Add(TelephoneIDInXML, (int)insert.Parameters["@Ident"].Value);

                    // Flagging the code as inserted stops later children from inserting it again
                    // through the recursion.
                    if (slInsertedParents.ContainsKey(TelephoneIDInXML))
                        slInsertedParents[TelephoneIDInXML] = true;

                    // IDs are treated as unique, so the scan stops at the first match.
                    break;

                }
            }
        }
  

        #region Запись таблиц в поток для записи в файл
        /// <summary>
        /// Attribute mapping makes WriteXml put each column in an attribute of the row element
        /// instead of in a child element.
        /// </summary>
        public void SetColumnMappingForTable(string tableName)
        {
            foreach (DataColumn c in ds.Tables[tableName].Columns)
                c.ColumnMapping = MappingType.Attribute;
        }
        public void WriteTableToStream(string tableName, StreamWriter writer)
        {
            // Empty tables are left out of the file entirely, so the import simply finds no
            // elements for them.
            if (ds.Tables[tableName].Rows.Count > 0)
                ds.Tables[tableName].WriteXml(writer);
        }
        #endregion



    }
}
