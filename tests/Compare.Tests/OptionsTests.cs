using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Model.FixedText;
using Xunit;

// The options job of TsCompare (011) through its own code: the configuration Program loads, the Options
// dialog MainWindow opens, its format / field / profile / prefix dialogs, and the save on OK.
public class OptionsTests
{
    static T Field<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public).GetValue(owner);
    }

    static void Type(TextBox box, string text, Control next)
    {
        box.Focus();
        box.Text = text;
        next.Focus();
    }

    [Fact]
    public void OptionsSavedOnOkAreShownAtNextStart()
    {
        // Program's start: a configuration that does not exist yet loads as an empty one.
        AppState.Properties = "test-" + Guid.NewGuid().ToString("N");
        AppState.Instance = ConfigurationProfile.FromConfiguration(AppState.Properties) ?? new ConfigurationProfile();
        string file = Path.Combine(ConfigurationProfile.DefaultConfigPath, AppState.Properties + ".xml");
        try
        {
            DialogScript script = new DialogScript()
                .On<OptionsForm>(f => Field<ToolStripButton>(f, "tsbTxtAdd").PerformClick())
                .On<FileFormatEditorForm>(f =>
                {
                    Field<ComboBox>(f, "cmbFileReader").SelectedItem = FileFormat.EnumFileFormat.Custom;
                    Type(Field<TextBox>(f, "txtExtensions"), "*.txt", Field<TextBox>(f, "nameTextBox"));
                    Field<ToolStripButton>(f, "tsbAddField").PerformClick();
                })
                .On<FieldEditorDialog>(f =>
                {
                    Type(Field<TextBox>(f, "startPosTextBox"), "3", Field<TextBox>(f, "lengthTextBox"));
                    Type(Field<TextBox>(f, "lengthTextBox"), "12", Field<Button>(f, "cmdOK"));
                    Field<Button>(f, "cmdOK").PerformClick();
                })
                .On<FileFormatEditorForm>(f => Field<Button>(f, "cmdOK").PerformClick())
                .On<OptionsForm>(f => Field<ToolStripButton>(f, "tsbAddProfile").PerformClick())
                .On<CompareProfileEditor>(f => Field<Button>(f, "btPrefixes").PerformClick())
                .On<PrefixesDialog>(f => Field<Button>(f, "btAddPrefix").PerformClick())
                .On<PrefixItemEditorForm>(f =>
                {
                    Type(Field<TextBox>(f, "txtPrefix"), "8", Field<TextBox>(f, "txtReplaceTo"));
                    Type(Field<TextBox>(f, "txtReplaceTo"), "7", Field<TextBox>(f, "txtPrefix"));
                    ((Button)f.AcceptButton).PerformClick();
                })
                .On<PrefixesDialog>(f => Field<Button>(f, "btOKPrefix").PerformClick())
                .On<CompareProfileEditor>(f => Field<Button>(f, "cmdOK").PerformClick())
                .On<OptionsForm>(f => Field<Button>(f, "btApply").PerformClick());

            using (MainWindow main = new MainWindow())
            {
                main.Show();
                script.Start();
                typeof(MainWindow).GetMethod("ShowConfigurationDialog", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(main, null);
                Assert.Null(script.Error);
            }

            Assert.True(File.Exists(file));
            // The next start loads the saved configuration the same way.
            AppState.Instance = ConfigurationProfile.FromConfiguration(AppState.Properties) ?? new ConfigurationProfile();
            FileFormat format = Assert.Single(AppState.Instance.FileFormats);
            Assert.Equal(FileFormat.EnumFileFormat.Custom, format.FileType);
            Assert.Equal("*.txt", format.FileExtensions);
            Model.FixedText.Field field = Assert.Single(format.Fields);
            Assert.Equal(3, field.StartPos);
            Assert.Equal(12, field.Length);
            CompareProfile profile = Assert.Single(AppState.Instance.CompareProfiles);
            NumberPrefix prefix = Assert.Single(profile.PrefixesList);
            Assert.Equal("8", prefix.Prefix);
            Assert.Equal("7", prefix.ReplaceTo);
            Assert.Equal("New format1 (*.txt)|*.txt", AppState.Instance.GetFormatsFilter());
            using (MainWindow main = new MainWindow())
            {
                Assert.Single(Field<ToolStripComboBox>(main, "tsComboProfiles").Items);
            }
        }
        finally
        {
            File.Delete(file);
        }
    }

    [Fact]
    public void FieldEditorRefusesANonNumericStartPosition()
    {
        Model.FixedText.Field field = new Model.FixedText.Field { Name = "Number", StartPos = 7, Length = 10, DataType = TypeCode.String };
        using (FieldEditorDialog dialog = new FieldEditorDialog())
        {
            dialog.fieldBindingSource.DataSource = field;
            dialog.Show();
            TextBox start = Field<TextBox>(dialog, "startPosTextBox");
            Button ok = Field<Button>(dialog, "cmdOK");

            Type(start, "abc", ok);
            Assert.Equal(7, field.StartPos);
            Assert.True(start.Focused);

            Type(start, "12", ok);
            Assert.Equal(12, field.StartPos);
        }
    }
}
