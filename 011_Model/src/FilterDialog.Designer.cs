using System;
using System.Collections.Generic;
using System.Windows.Forms;

public sealed class FilterDialog : Form
{
    #region Déclaration
    
    public enum FilterMode
    {
        eAucun,
    }

    private System.Collections.Generic.List<CallsTableControl.ColumnDescriptor> listeformattedfields=new List<CallsTableControl.ColumnDescriptor>();
    #endregion

    #region Constructeurs

    public FilterDialog(System.Collections.Generic.List<CallsTableControl.ColumnDescriptor> listeFormattedFields, FilterMode type_fichier_appel_form = FilterMode.eAucun)
    {
        InitializeComponent();

        //formatage de la liste des champs requetables
        listeformattedfields = listeFormattedFields;
        this.lbField.DataSource = this.listeformattedfields;
        this.lbField.SelectedIndexChanged += new EventHandler(delegate(Object o, EventArgs a)
        {
            string liste_champs=this.lbField.Items[lbField.SelectedIndex].ToString();
            liste_champs=liste_champs.Substring(liste_champs.IndexOf('(')+1);
            switch (liste_champs)
            {
                case "String)":
                    this.txStringValue.Visible = true;
                    this.dtPicker.Visible = false;
                    this.chTime.Visible = false;
                    this.txDoubleValue.Visible = false;
                    break;
                case "Double)":
                case "Decimal)":
                    this.txStringValue.Visible = false;
                    this.dtPicker.Visible = false;
                    this.chTime.Visible = false;
                    this.txDoubleValue.Visible = true;
                    break;
                case "DateTime)":
                    this.txStringValue.Visible = false;
                    this.dtPicker.Visible = true;
                    this.chTime.Visible = true;
                    this.txDoubleValue.Visible = false;
                    break;
                default:
                    this.txStringValue.Visible = true;
                    this.dtPicker.Visible = false;
                    this.chTime.Visible = false;
                    this.txDoubleValue.Visible = false;
                    break;
            }

        });

        this.txDoubleValue.TextChanged += new EventHandler(delegate(Object o, EventArgs a)
        {
            this.txDoubleValue.Text=Format_Password(this.txDoubleValue.Text);

            this.txDoubleValue.Text = Format_String(this.txDoubleValue.Text);
            this.txDoubleValue.Text=this.txDoubleValue.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator);
            this.txDoubleValue.Text=this.txDoubleValue.Text.Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator);
        });



        this.chTime.CheckStateChanged +=new EventHandler(chtime_CheckStateChanged);

        // selection par defaut
        this.lbOperators.SelectedIndex = 0;
        try
        {
            this.lbField.SelectedIndex = 0;
        }
        catch
        {
        }
        

        // contenu par defaut
        this.SetQuery("");

    }

    #endregion

    #region Form Event
    void chtime_CheckStateChanged(object sender, EventArgs e)
    {
        if (this.chTime.CheckState == CheckState.Checked)
        {
            this.dtPicker.Format = DateTimePickerFormat.Time;
        }
        else
        {
            this.dtPicker.Format = DateTimePickerFormat.Short;
        }
    }

    void frmDataGridViewColumnSelection_Load(object sender, EventArgs e)
    {
       
    }
    
    //*********************
    //	Evenement bouton fermer
    //*********************
    private void btCancel_Click(object sender, EventArgs e)
    {
        // fermer la form
        Close();
    }

    //*********************
    //	Evenement bouton Ok 
    //*********************
    private void btOk_Click(object sender, EventArgs e)
    {
        // fermer la form
        Close();
    }

    //*********************
    //	Evenement bouton And 
    //*********************
    private void btAnd_Click(object sender, EventArgs e)
    {
        ConstruireQuery(QueryOperator.And);
    }


    //*********************
    //	Evenement bouton Or
    //*********************		
    void btOr_Click(object sender, EventArgs e)
    {
        ConstruireQuery(QueryOperator.Or);
    }


    #endregion

    #region Métodos Publics

    //*********************
    //	acces à la liste des critere que l on retourn à
    //  l'appli principale
    //*********************		
    public string GetQuery()
    {
        return txString.Text;
    }

    public void SetQuery(string value)
    {
        txString.Text = value;
    }
    #endregion 

    #region Methodes Privées
    enum QueryOperator
    {
        Or,
        And,
    }

    private void ConstruireQuery(QueryOperator AndOr)
    {

        string query_string = "";
        string nom_du_champs = ((CallsTableControl.ColumnDescriptor)this.lbField.SelectedItem).ColumnName;
        string txValue;
        
        // construire la requete
        if (this.txStringValue.Visible)
        {
            // texte garanti
            txValue = this.txStringValue.Text.Replace("'", "''");
            query_string = string.Format("[{0}] {1} '{2}'", nom_du_champs, this.lbOperators.SelectedItem.ToString(), txValue);
        }

        if (this.txDoubleValue.Visible)
        {
            // double garanti
            txValue = this.txDoubleValue.Text.Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator, ".");
            query_string = string.Format("[{0}] {1} {2}", nom_du_champs, this.lbOperators.SelectedItem.ToString(), txValue);
        }
        if (this.dtPicker.Visible)
        {
            // jour sans l'heure
            if (this.dtPicker.Format == DateTimePickerFormat.Short)
            {
               txValue = Format_Date(this.dtPicker.Value, false);
            }
            else // l heure mais pas le jour
            {
                txValue = Format_Time(this.dtPicker.Value, true);
            }
            
            query_string = string.Format("[{0}] {1} {2}", nom_du_champs, this.lbOperators.SelectedItem.ToString(), txValue);
        }
        // pas la 1er clause => AND ou OR selon le bouton appuyé
        if (this.txString.Text.Trim().Length > 1)	
        {


            if(AndOr == QueryOperator.And)
            {query_string = query_string.Insert(0," AND ");}
            else
            {query_string = query_string.Insert(0," OR ");}
        }

        
        this.txString.AppendText(query_string);
    }
    #endregion

    #region Utile
    private string Format_Password(string mdp)
    {
        string resul = mdp;
        resul = resul.Replace("/", "");
        resul = resul.Replace(":", "");
        resul = resul.Replace(";", "");
        resul = resul.Replace("'", "");
        resul = resul.Replace("\"", "");
        resul = resul.Replace("`", "");
        resul = resul.Replace("?", "");
        resul = resul.Replace("[", "");
        resul = resul.Replace("]", "");
        resul = resul.Replace("{", "");
        resul = resul.Replace("}", "");
        resul = resul.Replace("\\", "");
        resul = resul.Replace(" ", "");
        return resul;
    }


    private string Format_String( string chaine)
    {
        string res = chaine.ToLower();
        res = res.Replace("a", "");
        res = res.Replace("b", "");
        res = res.Replace("c", "");
        res = res.Replace("d", "");
        res = res.Replace("e", "");
        res = res.Replace("f", "");
        res = res.Replace("g", "");
        res = res.Replace("h", "");
        res = res.Replace("i", "");
        res = res.Replace("y", "");
        res = res.Replace("k", "");
        res = res.Replace("l", "");
        res = res.Replace("m", "");
        res = res.Replace("n", "");
        res = res.Replace("o", "");
        res = res.Replace("p", "");
        res = res.Replace("q", "");
        res = res.Replace("r", "");
        res = res.Replace("s", "");
        res = res.Replace("t", "");
        res = res.Replace("u", "");
        res = res.Replace("w", "");
        res = res.Replace("v", "");
        res = res.Replace("x", "");
        res = res.Replace("y", "");
        res = res.Replace("z", "");
        res = res.Replace("й", "");
        res = res.Replace("ц", "");

        res = res.Replace("у", "");
        res = res.Replace("к", "");
        res = res.Replace("е", "");
        res = res.Replace("н", "");
        res = res.Replace("г", "");
        res = res.Replace("ш", "");
        res = res.Replace("щ", "");
        res = res.Replace("з", "");
        res = res.Replace("х", "");
        res = res.Replace("ъ", "");
        res = res.Replace("ф", "");
        res = res.Replace("ы", "");
        res = res.Replace("в", "");
        res = res.Replace("а", "");
        res = res.Replace("п", "");
        res = res.Replace("р", "");
        res = res.Replace("о", "");
        res = res.Replace("л", "");
        res = res.Replace("д", "");
        res = res.Replace("ж", "");
        res = res.Replace("э", "");
        res = res.Replace("я", "");
        res = res.Replace("ч", "");
        res = res.Replace("с", "");
        res = res.Replace("м", "");
        res = res.Replace("и", "");
        res = res.Replace("т", "");
        res = res.Replace("ь", "");
        res = res.Replace("б", "");
        res = res.Replace("ю", "");
        return res;
    }


    private string  Format_Date(DateTime val, bool out_oper)
    {
        string outpt = "";

        if (out_oper) // ' out, # in
            {outpt = "'"+val.ToString("yyyyMMdd")+"'";}
        else
            {outpt = "#"+val.ToString("yyyy-MM-dd")+"#";}

        return outpt;}


    private string  Format_Time(DateTime val, bool out_oper)
    {
        string outpt = "";

        if (out_oper) // ' out, # in
            {outpt = "'18991230 "+val.ToString("HH:mm:ss")+"'";}
        else
            {outpt = "#"+val.ToString("HH:mm:ss")+"#";}

        return outpt;}
    #endregion

    #region Code généré par le Concepteur Windows Form

    private System.ComponentModel.IContainer components = null;

    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FilterDialog));
        this.lbField = new System.Windows.Forms.ListBox();
        this.lbOperators = new System.Windows.Forms.ListBox();
        this.txStringValue = new System.Windows.Forms.TextBox();
        this.dtPicker = new System.Windows.Forms.DateTimePicker();
        this.chTime = new System.Windows.Forms.CheckBox();
        this.txDoubleValue = new System.Windows.Forms.TextBox();
        this.txString = new System.Windows.Forms.TextBox();
        this.btOk = new System.Windows.Forms.Button();
        this.btCancel = new System.Windows.Forms.Button();
        this.btAnd = new System.Windows.Forms.Button();
        this.btOr = new System.Windows.Forms.Button();
        this.lblAvailableFields = new System.Windows.Forms.Label();
        this.SuspendLayout();
        // 
        // lbField
        // 
        resources.ApplyResources(this.lbField, "lbField");
        this.lbField.FormattingEnabled = true;
        this.lbField.Name = "lbField";
        // 
        // lbOperators
        // 
        resources.ApplyResources(this.lbOperators, "lbOperators");
        this.lbOperators.FormattingEnabled = true;
        this.lbOperators.Items.AddRange(new object[] {
            resources.GetString("lbOperators.Items"),
            resources.GetString("lbOperators.Items1"),
            resources.GetString("lbOperators.Items2"),
            resources.GetString("lbOperators.Items3"),
            resources.GetString("lbOperators.Items4"),
            resources.GetString("lbOperators.Items5"),
            resources.GetString("lbOperators.Items6"),
            resources.GetString("lbOperators.Items7")});
        this.lbOperators.Name = "lbOperators";
        // 
        // txStringValue
        // 
        resources.ApplyResources(this.txStringValue, "txStringValue");
        this.txStringValue.Name = "txStringValue";
        // 
        // dtPicker
        // 
        resources.ApplyResources(this.dtPicker, "dtPicker");
        this.dtPicker.Format = System.Windows.Forms.DateTimePickerFormat.Short;
        this.dtPicker.Name = "dtPicker";
        // 
        // chTime
        // 
        resources.ApplyResources(this.chTime, "chTime");
        this.chTime.Name = "chTime";
        this.chTime.UseVisualStyleBackColor = true;
        // 
        // txDoubleValue
        // 
        resources.ApplyResources(this.txDoubleValue, "txDoubleValue");
        this.txDoubleValue.Name = "txDoubleValue";
        // 
        // txString
        // 
        resources.ApplyResources(this.txString, "txString");
        this.txString.Name = "txString";
        // 
        // btOk
        // 
        resources.ApplyResources(this.btOk, "btOk");
        this.btOk.DialogResult = System.Windows.Forms.DialogResult.OK;
        this.btOk.Name = "btOk";
        this.btOk.UseVisualStyleBackColor = true;
        this.btOk.Click += new System.EventHandler(this.btOk_Click);
        // 
        // btCancel
        // 
        resources.ApplyResources(this.btCancel, "btCancel");
        this.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        this.btCancel.Name = "btCancel";
        this.btCancel.UseVisualStyleBackColor = true;
        this.btCancel.Click += new System.EventHandler(this.btCancel_Click);
        // 
        // btAnd
        // 
        resources.ApplyResources(this.btAnd, "btAnd");
        this.btAnd.Name = "btAnd";
        this.btAnd.UseVisualStyleBackColor = true;
        this.btAnd.Click += new System.EventHandler(this.btAnd_Click);
        // 
        // btOr
        // 
        resources.ApplyResources(this.btOr, "btOr");
        this.btOr.Name = "btOr";
        this.btOr.UseVisualStyleBackColor = true;
        this.btOr.Click += new System.EventHandler(this.btOr_Click);
        // 
        // lblAvailableFields
        // 
        resources.ApplyResources(this.lblAvailableFields, "lblAvailableFields");
        this.lblAvailableFields.Name = "lblAvailableFields";
        // 
        // frmQueryBuilder
        // 
        resources.ApplyResources(this, "$this");
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.CancelButton = this.btCancel;
        this.Controls.Add(this.lblAvailableFields);
        this.Controls.Add(this.btOr);
        this.Controls.Add(this.btAnd);
        this.Controls.Add(this.btCancel);
        this.Controls.Add(this.btOk);
        this.Controls.Add(this.txString);
        this.Controls.Add(this.txDoubleValue);
        this.Controls.Add(this.chTime);
        this.Controls.Add(this.dtPicker);
        this.Controls.Add(this.txStringValue);
        this.Controls.Add(this.lbOperators);
        this.Controls.Add(this.lbField);
        this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
        this.MaximizeBox = false;
        this.MinimizeBox = false;
        this.Name = "frmQueryBuilder";
        this.ShowInTaskbar = false;
        this.Load += new System.EventHandler(this.frmDataGridViewColumnSelection_Load);
        this.ResumeLayout(false);
        this.PerformLayout();
    }

    private System.Windows.Forms.ListBox lbField;
    private System.Windows.Forms.ListBox lbOperators;
    private System.Windows.Forms.TextBox txStringValue;
    private System.Windows.Forms.DateTimePicker dtPicker;
    private System.Windows.Forms.CheckBox chTime;
    private System.Windows.Forms.TextBox txDoubleValue;
    private System.Windows.Forms.TextBox txString;
    private System.Windows.Forms.Button btOk;
    private System.Windows.Forms.Button btCancel;
    private System.Windows.Forms.Button btAnd;
    private System.Windows.Forms.Button btOr;
    private System.Windows.Forms.Label lblAvailableFields;

    #endregion

}
