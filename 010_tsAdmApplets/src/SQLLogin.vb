' Wraps a connection dialog in a COM-visible class, so a caller can set options through
' properties, show the dialog and read back the edited connection string. Create must run before
' ShowDialog or Dispose, because it builds the dialog held in Handler that both of them use.
' ShowDialog pushes the stored options into that dialog and adds optional driver and auto-connect
' rows to its layout table. After the dialog closes, it copies the user's choices back into the
' fields. Separate helpers convert between ADO and .NET connection string formats, set the
' application name, and encrypt or decrypt a password with AES keyed from a passphrase and salt.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Drawing

Imports QuataRo.Dialogs.SQLConnect
Imports QuataRo.Shared.Components
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports System.IO

''' <summary>
''' The three GUID constants identify the class, its interface and its event interface to COM
''' clients, so changing them breaks existing registrations.
''' </summary>
<ComClass(SQLLogin.ClassId, SQLLogin.InterfaceId, SQLLogin.EventsId)> _
Public Class SQLLogin

    Public Const ClassId As String = "5f706963-f83a-494c-9170-e0c23cc8eb04"
    Public Const InterfaceId As String = "e13689a1-4ebc-4b69-9625-133973b73e22"
    Public Const EventsId As String = "41a74c4a-076f-4fce-9b1a-15241eeee14f"

    Private v_ConnectionString As String = String.Empty
    ''' <summary>
    ''' This is filled only by ShowDialog, after the dialog's password has been cleared, so it stays
    ''' empty until a dialog has been shown.
    ''' </summary>
    Private v_ConnectionStringNoPassword As String = String.Empty
    Private v_AutoConnectVisible As Boolean = False
    Private v_SQLDriverVisible As Boolean = False
    Private v_SavePassword As Boolean = False
    Private v_SavePasswordVisible As Boolean = True
    Private v_AutoConnect As Boolean = False
    Private v_TryAutoConnect As Boolean = False
    ''' <summary>
    ''' This is an index into the three-entry driver list built in ShowDialog, and ToADO casts it to
    ''' the converter's driver enum.
    ''' </summary>
    Private v_Driver As Int32 = 0
    Private v_ServerName As String = StringResolver.DecodeString(1237697175)
    Private Handler As SQLConnectDialog
    <ComVisible(True)>
    Public Property ConnectionString() As String
        Get
            Return v_ConnectionString
        End Get
        Set(ByVal value As String)
            v_ConnectionString = value
        End Set
    End Property
    Public ReadOnly Property ConnectionStringNoPassword() As String
        Get
            Return v_ConnectionStringNoPassword
        End Get
    End Property
    Public Property AutoConnectVisible() As Boolean
        Get
            Return v_AutoConnectVisible
        End Get
        Set(ByVal value As Boolean)
            v_AutoConnectVisible = value
        End Set
    End Property
    Public Property DriverVisible() As Boolean
        Get
            Return v_SQLDriverVisible
        End Get
        Set(ByVal value As Boolean)
            v_SQLDriverVisible = value
        End Set
    End Property
    Public Property SavePassword() As Boolean
        Get
            Return v_SavePassword
        End Get
        Set(ByVal value As Boolean)
            v_SavePassword = value
        End Set
    End Property
    Public Property SavePasswordVisible() As Boolean
        Get
            Return v_SavePasswordVisible
        End Get
        Set(ByVal value As Boolean)
            v_SavePasswordVisible = value
        End Set
    End Property
    Public Property AutoConnect() As Boolean
        Get
            Return v_AutoConnect
        End Get
        Set(ByVal value As Boolean)
            v_AutoConnect = value
        End Set
    End Property
    Public Property TryAutoConnect() As Boolean
        Get
            Return v_TryAutoConnect
        End Get
        Set(ByVal value As Boolean)
            v_TryAutoConnect = value
        End Set
    End Property
    Public Property Driver() As Integer
        Get
            Return v_Driver
        End Get
        Set(ByVal value As Integer)
            v_Driver = value
        End Set
    End Property
    Public Property ServerName() As String
        Get
            Return v_ServerName
        End Get
        Set(ByVal value As String)
            v_ServerName = value
        End Set
    End Property

    Public Function ToADO() As String
        ' The integer Driver is cast straight to the converter's enum, so the combo box order and
        ' the enum share one numbering.
        Return ConnectionStringConverter.NetToAdo(ConnectionString, CType(Driver, ConnectionStringConverter.enumDatabaseDriver))
    End Function

    Public Sub FromAdo(ByVal ADOCnString As String)
        ConnectionString = ConnectionStringConverter.AdoToNet(ADOCnString)
    End Sub

    <ComVisible(True)>
    Public Sub Create(ByVal ConnectionString As String)
        ' Handler is built only here, and ShowDialog and Dispose use it without a check, so they
        ' need Create to have run first.
        Me.ConnectionString = ConnectionString
        Handler = New SQLConnectDialog(ConnectionString)
    End Sub


    Public Sub InitObnerenLanguage()
        Dim LanguageResult As String

        Try
            ' OpenSubKey returns Nothing when the key is missing, and the call on it then throws
            ' into the empty Catch, which leaves the UI culture unchanged. If the key exists but
            ' has no default value, en-GB is used.
            Using LanguageKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Velnotix\Obneren", False)
                LanguageResult = LanguageKey.GetValue("", "en-GB", RegistryValueOptions.None).ToString()
            End Using
            My.Application.ChangeUICulture(LanguageResult)
        Catch ex As Exception
        End Try
    End Sub

    Public Function SetConnectionStringApplication(ByVal cnString As String, ByVal ApplicationName As String) As String
        ' The builder parses cnString and replaces only the Application Name keyword before
        ' serialising again. An unparsable string throws from the constructor.
        Dim cb As New SqlClient.SqlConnectionStringBuilder(cnString) With {.ApplicationName = ApplicationName}
        Return cb.ConnectionString
    End Function

    Public Function Encode(ByVal ActualPassword As String, ByVal Passphrase As String, ByVal salt() As Byte) As String
        Try
            Dim aes As Aes = Aes.Create()

            Dim plainBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(ActualPassword)

            Dim msEncrypt As New MemoryStream
            Dim csEncrypt As CryptoStream

            ' derive key and iv
            Dim rfc1 As New Rfc2898DeriveBytes(Passphrase, salt)
            ' One Rfc2898DeriveBytes stream gives the key first and then the IV. With the default
            ' 256-bit key and 128-bit block, that is 32 bytes of key followed by 16 bytes of IV.
            ' Decode must draw them in the same order, with the same passphrase and salt, to get
            ' matching bytes.
            csEncrypt = New CryptoStream(msEncrypt, aes.CreateEncryptor(rfc1.GetBytes(CInt(aes.KeySize / 8)), _
                                                                        rfc1.GetBytes(CInt(aes.BlockSize / 8))), CryptoStreamMode.Write)
            csEncrypt.Write(plainBytes, 0, plainBytes.Length)
            ' Closing the crypto stream flushes the final padded block into msEncrypt, so reading
            ' the array before this point would miss it.
            csEncrypt.Close()
            Dim encryptedBytes() As Byte = msEncrypt.ToArray
            msEncrypt.Close()
            ' For example, a 5-byte password pads to one 16-byte block, which gives a 24-character
            ' Base64 string.
            Return Convert.ToBase64String(encryptedBytes)
        Catch ex As System.Reflection.TargetInvocationException
            ' On this exception the plain text comes back unchanged instead of ciphertext.
            Return ActualPassword
        End Try

    End Function

    Public Function Decode(ByVal EncryptedString As String, ByVal Passphrase As String, ByVal salt() As Byte) As String
        Try
            Dim aes As Aes = Aes.Create()

            Dim encryptedBytes() As Byte = Convert.FromBase64String(EncryptedString)

            Dim msDecrypt As New MemoryStream(encryptedBytes)
            Dim csDecrypt As CryptoStream
            Dim decryptedBytes() As Byte

            ' derive key and iv
            Dim rfc1 As New Rfc2898DeriveBytes(Passphrase, salt)
            csDecrypt = New CryptoStream(msDecrypt, aes.CreateDecryptor(rfc1.GetBytes(CInt(aes.KeySize / 8)), _
                                                                        rfc1.GetBytes(CInt(aes.BlockSize / 8))), CryptoStreamMode.Read)

            ' The buffer holds one byte more than the ciphertext. That is enough, because removing
            ' the padding leaves the plain text shorter than the ciphertext.
            ReDim decryptedBytes(encryptedBytes.Length)
            Dim totalRead As Integer = 0
            Dim bytesRead As Integer
            ' One Read call may return fewer bytes than are available, so reading repeats until it
            ' returns 0. totalRead marks where the next read writes.
            Do
                bytesRead = csDecrypt.Read(decryptedBytes, totalRead, decryptedBytes.Length - totalRead)
                totalRead += bytesRead
            Loop While bytesRead > 0
            csDecrypt.Close()
            msDecrypt.Close()

            ' Only the first totalRead bytes are decoded, so the unused tail of the buffer is
            ' ignored. For example, a 16-byte ciphertext of a 5-byte password gives a totalRead of
            ' 5.
            Return System.Text.Encoding.UTF8.GetString(decryptedBytes, 0, totalRead)
        Catch ex As System.Reflection.TargetInvocationException
            ' On this exception the input string comes back unchanged.
            Return EncryptedString
        End Try

    End Function

    Public Function ShowDialog() As Integer
        ' Layout is suspended while the extra rows are added, and it resumes before the shared
        ' properties are set.
        Handler.SuspendLayout()

        '
        ' Driver type combobox
        '
        Dim cmbDatabaseDriver As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
        cmbDatabaseDriver.Size = Handler.cmbDatabaseName.Size
        With cmbDatabaseDriver
            .Items.AddRange({"MS SQL Server", "Microsoft SQL Server Compact", "Firebird"})
            ' The combo box is built even when it is hidden, because its SelectedIndex is read
            ' back into Driver afterwards. A Driver outside 0 to 2 throws here.
            .SelectedIndex = Me.Driver
        End With

        If DriverVisible Then
            ' Headline
            Dim DriverHeader As New Label() With {.Text = Resources2.GetSecondaryMessage(), .Visible = True, .AutoSize = True}

            ' container
            Dim TableCell As New Panel() With {.Visible = True}
            TableCell.Size = New Size(Handler.Width, cmbDatabaseDriver.Height + 3)

            TableCell.Controls.Add(DriverHeader)
            TableCell.Controls.Add(cmbDatabaseDriver)
            Handler.LayoutTable.Controls.Add(TableCell)
            ' Using the database-name combo box's coordinates lines the new control up with the
            ' dialog's existing input column.
            cmbDatabaseDriver.Location = New Point(Handler.cmbDatabaseName.Location.X, Handler.cmbDatabaseName.Location.Y)
            DriverHeader.Location = New Point(4, 6)
            ' The dialog grows by the new row's height plus the table's top and bottom margins, so
            ' the existing rows keep their space.
            Handler.Height += TableCell.Height + Handler.LayoutTable.Margin.Top + Handler.LayoutTable.Margin.Bottom
        End If


        '
        ' AutoConnect checkbox
        '
        Dim cmbAutoConnect As New CheckBox() With {.Text = Resources2.GetPrimaryMessage(), .Visible = True}
        ' The check box is also created when it is hidden, so AutoConnect round-trips unchanged
        ' through the read-back.
        cmbAutoConnect.Checked = AutoConnect
        cmbAutoConnect.AutoSize = True
        If AutoConnectVisible Then

            '
            ' Panel
            '
            Dim AutoConnectCell As New Panel With {.Visible = True}
            AutoConnectCell.Size = New Size(Handler.Width, cmbAutoConnect.Height)
            AutoConnectCell.Controls.Add(cmbAutoConnect)
            cmbAutoConnect.Location = New Point(Handler.cmbDatabaseName.Location.X, Handler.cmbDatabaseName.Location.Y)
            Handler.LayoutTable.Controls.Add(AutoConnectCell)
            Handler.Height += AutoConnectCell.Height + Handler.LayoutTable.Margin.Top + Handler.LayoutTable.Margin.Bottom
        End If
        Handler.ResumeLayout()
        '
        ' Shared Properties
        '
        Handler.ConnectionInfo.ConnectionString = ConnectionString
        Handler.TryAutoConnect = TryAutoConnect
        Handler.DisposeConnection = True

        ' Hiding the save-password option only disables the check box. RememberPassword is still
        ' set from SavePassword.
        If Not SavePasswordVisible Then
            Handler.chkSavePassword.Enabled = False
        End If

        Handler.RememberPassword = SavePassword

        '
        ' Show dialog
        '
        Dim result As DialogResult = Handler.ShowDialog()

        '
        ' Get shared properties
        '
        AutoConnect = cmbAutoConnect.Checked
        ' These read-backs run for any dialog result, so even a cancelled dialog overwrites
        ' AutoConnect, Driver and ConnectionString with whatever the controls hold.
        Driver = cmbDatabaseDriver.SelectedIndex
        ConnectionString = Handler.ConnectionInfo.ConnectionString


        ' The password is cleared only after ConnectionString has taken the full string, so the
        ' next read gives the variant without a password.
        Handler.ConnectionInfo.Password = String.Empty
        v_ConnectionStringNoPassword = Handler.ConnectionInfo.ConnectionString
        v_SavePassword = Handler.RememberPassword
        ' The DialogResult value is returned as an integer for COM callers, for example OK as 1
        ' and Cancel as 2.
        Return CInt(result)

    End Function
    Public Sub Dispose()
        ' Afterwards Handler is Nothing, so ShowDialog needs another Create call first.
        Handler.Dispose()
        Handler = Nothing
    End Sub
End Class
