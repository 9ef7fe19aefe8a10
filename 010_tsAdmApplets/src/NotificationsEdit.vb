Imports QuataRo.Obneren.SendMail
Imports tsSettingsModule
Imports QuataRo.Shared.Components.UI
Imports System.Runtime.InteropServices
Imports QuataRo.Shared.Components

''' <summary>
''' The three GUIDs below identify the class, its interface and its events to COM hosts. Registered
''' clients find the control by them, so they must stay fixed once published.
''' </summary>
<ComClass(NotificationsEdit.ClassId, NotificationsEdit.InterfaceId, NotificationsEdit.EventsId)> _
Public Class NotificationsEdit
    Inherits System.Windows.Forms.UserControl
    Public Const ClassId As String = "da0d05cb-ab9c-4212-b44f-c6f267ee2fab"
    Public Const InterfaceId As String = "5ca17819-6ff8-4413-a79c-d3ab0b2b01f1"
    Public Const EventsId As String = "b977fb83-fac4-4a6d-b9fb-c50257b398a2"
    ''' <summary>
    ''' Click and DblClick are raised through the COM events interface, because hosts cannot see the
    ''' inherited WinForms events.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()
    Private m_Settings As SetupSettings
    Private m_Key As String
    ' Наличие изменений в настройках
    Private m_DirtyData As Boolean = False
    ' Текущая операция тулбара
    Private m_CurrentOperation As String

#Region " Component Designer generated code "

    ''' <summary>
    ''' Конструктор
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        OnCreateControl()


    End Sub

#End Region

#Region "Регистрация COM"
    ''' <summary>
    ''' Runs when the assembly is registered for COM, so the control is registered together with the
    ''' class.
    ''' </summary>
    <ComRegisterFunction(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub RegisterFunction(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub UnregisterFunction(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "Обработка событий"
    Private Sub Component_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub Component_DoubleClick(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub


    ''' <summary>
    ''' Свойство Visible
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            ' Visible and Enabled are redeclared here only so that they appear on the COM
            ' interface. Both forward to the base control unchanged.
            Return MyBase.Visible()
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Свойство Enabled
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled()
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Свойство ForegroundColor
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            ' Hosts pass colours as OLE colour integers, so both colour properties convert at this
            ' boundary.
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    ''' Свойство BackgroundColor
    ''' </summary>
    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    ''' Свойство BackgroundImage
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image

        Get
            ' Заглушка - ничего не возвращаем
            Return Nothing

        End Get

        Set(ByVal Value As Image)
            ' Заглушка
            If Not IsNothing(Value) Then
                ' The setter always clears the base image whatever is passed, and the getter
                ' always returns Nothing.
                MsgBox("Background image is not supported.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing

        End Set

    End Property

    ''' <summary>
    ''' Перерисовка компонента
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()

    End Sub
#End Region

#Region "Обработка системных событий"
    ''' <summary>
    ''' Обработчик потери фокуса элементом управления
    ''' </summary>
    ''' <param name="sender">объект вызвавший событие</param>
    ''' <param name="e">аргументы события</param>
    Private Sub EnterLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' Функция обработки системных сообщений WM_GETDLGCODE
    ''' </summary>
    ''' <param name="m">Системные аргументы</param>
    ''' <remarks>Функция переопределяет поведение системной функции обработки сообщений WndProc</remarks>
    <System.Security.Permissions.SecurityPermissionAttribute _
        (System.Security.Permissions.SecurityAction.LinkDemand, _
        Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)

        If m.Msg = 7 Then
            'Обработка системного сообщения WM_SETFOCUS
            Me.OnEnter(New EventArgs)

        ElseIf m.Msg = 528 Then
            'Обработка системного сообщения WM_PARENTNOTIFY
            If (m.WParam.ToInt32 = 513) OrElse (m.WParam.ToInt32 = 516) Then
                '513 = WM_LBUTTONDOWN 516 = WM_RBUTTONDOWN 
                If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs)
            End If

        ElseIf m.Msg = 2 Then
            'Обработка системного сообщения WM_DESTROY
            If Not IsDisposed AndAlso Not Disposing Then
                ' A destroyed host window also disposes the control. The guard stops a second
                ' Dispose while disposal is already under way.
                Me.Dispose()
            End If

        End If
        ' Base handling runs for every message, including the three handled above.
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Обработчик события добавления дочернего элемента управления
    ''' </summary>
    ''' <param name="sender">Объект вызвавший событие</param>
    ''' <param name="e">параметры события</param>
    ''' <remarks>Событие возникает при создании дочернего элемента управления</remarks>
    Private Sub ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ' Подключаем обработчик события Leave()
        AxFocusHost.HookFocusEvents(e.Control, AddressOf ValidateAndLeave)
    End Sub

    ''' <summary>
    ''' Обработчик потери фокуса сложным контролом
    ''' </summary>
    ''' <param name="sender">объект вызвавший событие</param>
    ''' <param name="e">аргументы события</param>
    ''' <remarks>удостоверяется, что фокус ушел за пределы сложного контрола, а не на его дочерний контрол 
    ''' и вызывает обработчик события LostFocus().</remarks>
    Friend Sub ValidateAndLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus moving between child controls must not count as leaving the applet.
        If Not Me.ContainsFocus Then
            Me.OnLeave(e)
            If Me.CausesValidation Then
                Dim ce As New System.ComponentModel.CancelEventArgs
                Me.OnValidating(ce)
                ' If validation is cancelled, focus goes back to the child that had it. Validated
                ' is raised only when nothing was cancelled or no child is active.
                If ce.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                    Me.ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Реализация интерфейса апплета"

    ''' <summary>
    ''' Функция инициализации апплета
    ''' </summary>
    ''' <param name="pSettings">Глобальные настройки</param>
    Public Sub Init(ByVal pSettings As Object)
        Dim strValue As String
        Try
            ' This is a late-bound conversion from Object. A host object of another type throws
            ' here, and the Catch swallows it, leaving the applet without settings.
            m_Settings = pSettings
            'Запрос опции отображении апплета
            m_Key = m_Settings.GetOption("Notification default key").ToString()
            'Добавление узла в дерево
            strValue = "Notifications"
            m_Settings.AddTreeSubitem(CurrentModulID(), ResourceStrings.GetText231(), strValue)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Обработка щелчка по элементу дерева
    ''' </summary>
    ''' <param name="Key">Ключ элемента дерева, для которого сработало событие</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function ItemClick(ByVal Key As String) As Boolean


    End Function

    ''' <summary>
    ''' Обработка правого клика на дереве
    ''' </summary>
    ''' <param name="Key">ключ элемента дерева, для которого вызвано меню</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' The key is stored but the function returns the default False, so the host still handles
        ' the menu.
        m_CurrentOperation = Key

    End Function

    ''' <summary>
    ''' Обработка нажатия кнопок на тулбаре
    ''' </summary>
    ''' <param name="Key">название кнопки на которую нажал пользователь</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' Keys are compared in upper case, so the host may send them in any case. Unknown keys
        ' return False so the host can handle them itself.
        Select Case UCase(Key)
            Case "RLOAD"
                ReloadConfiguration()
            Case "SAVE"
                SaveConfiguration()
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Отработка события AfterLabelEdit на контроле TreeView
    ''' </summary>
    ''' <param name="Key">Ключ элемента дерева, для которого сработало событие</param>
    ''' <param name="Cancel">Для отмены изменений установить значение 1, для подтверждения 0</param>
    ''' <param name="NewString">Новое значение параметра или имя элемента</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Integer, ByVal NewString As String) As Boolean

    End Function

    ''' <summary>
    ''' Обработка события BeforeLabelEdit на контроле TreeView
    ''' </summary>
    ''' <param name="Key">Ключ элемента дерева, для которого сработало событие</param>
    ''' <param name="Cancel">Для отмены изменений установить значение 1, для подтверждения 0</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function TreeBeforeLabelEdit(ByVal Key As String, ByVal Cancel As String) As Boolean

    End Function

    ''' <summary>
    ''' Запрос апплета на наличие дополнительных обработчиков событий для выбранного элемента
    ''' </summary>
    ''' <param name="Key">Ключ элемента дерева, для которого сработало событие</param>
    ''' <returns>Возвращает True, если апплет предоставляет собственную обработку для выбранного элемента</returns>
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Exit Function returns the default False, so only the applet's own tree node is claimed.
        If Key <> CurrentModulID() Then Exit Function
        Return True
    End Function

    ''' <summary>
    ''' Запрос апплета возможности исчезнуть
    ''' </summary>
    ''' <returns>Возвращает True, если он может исчезнуть</returns>
    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Отображение апплета
    ''' </summary>
    ''' <param name="Key">Ключ элемента дерева, для которого сработало событие</param>
    ''' <returns>Возвращает True, если событие обработано</returns>
    Public Function Show(ByVal Key As String) As Boolean
        Dim pSettings As SetupSettings
        Dim Index As Integer
        Try
            pSettings = m_Settings
            With pSettings
                Index = 1
                .AddButton("RLOAD", String.Empty, Index)
                Index = 16
                .AddButton("SAVE", ResourceStrings.GetText223(), Index)
            End With

            ' Every Show reloads from the file, which discards any unsaved edits on the page.
            ReloadConfiguration()

            pSettings = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' True is returned even when setup failed, because the error has already been shown.
        Return True

    End Function

#End Region

#Region "Обработка УС тулбара"

    ''' <summary>
    ''' Перечитать конфигацию
    ''' </summary>
    Private Sub ReloadConfiguration()
        Dim mAddressBook As MailerConfiguration

        Try
            ' A missing or unreadable file is replaced by default settings, which are also written
            ' back to disk.
            mAddressBook = MailerConfiguration.FromFile("mailer")
        Catch
            mAddressBook = New MailerConfiguration()
            mAddressBook.ToFile("mailer")
        End Try

        txtServerName.Text = mAddressBook.SmtpServer
        txtPort.Text = mAddressBook.SmtpPort.ToString()
        ' A single enum holds both checkboxes. SSL implies authentication, and None clears both.
        chkAuthentication.Checked = Not mAddressBook.SmtpAuthenticationType = enumSMTPAuthentication.None
        chkSSL.Checked = mAddressBook.SmtpAuthenticationType = enumSMTPAuthentication.SSL
        txtLogin.Text = mAddressBook.UserName
        ' The stored password is never shown. A grey placeholder appears instead, and an empty Tag
        ' marks the field as untouched.
        txtPassword.Text = ResourceStrings.GetText246()
        txtPassword.ForeColor = SystemColors.ControlDark
        txtPassword.UseSystemPasswordChar = False
        txtPassword.Tag = String.Empty

        txtFromAddress.Text = mAddressBook.SenderAddress
        txtFromName.Text = mAddressBook.SenderName
        txtTo.Text = mAddressBook.ToAddress
        txtSubject.Text = mAddressBook.Subject
        ' The stored template keeps line breaks as the gcMessageTemplate marker. It is turned into
        ' real line breaks for the multi-line box.
        txtMessage.Text = mAddressBook.MessageTemplate.Replace(gcMessageTemplate, vbNewLine)

        ' The flag must be reset last, because filling the boxes above raises ChildrenTextChanged
        ' and sets it to True.
        m_DirtyData = False

    End Sub

    ''' <summary>
    ''' Сохранить конфигурацию
    ''' </summary>
    Private Sub SaveConfiguration()
        Dim mAddressBook As MailerConfiguration

        Try
            mAddressBook = MailerConfiguration.FromFile("mailer")
        Catch
            mAddressBook = New MailerConfiguration()
            mAddressBook.ToFile("mailer")
        End Try

        mAddressBook.SmtpServer = txtServerName.Text
        ' The property is passed ByRef by copy-in/copy-out, and a failed parse writes 0 back. For
        ' example, the text "25a" is saved as port 0.
        Integer.TryParse(txtPort.Text, mAddressBook.SmtpPort)
        ' SSL is recorded only when authentication is on. chkSSL sits inside pnlAuthentication,
        ' which is disabled otherwise.
        If chkAuthentication.Checked Then
            If chkSSL.Checked Then
                mAddressBook.SmtpAuthenticationType = enumSMTPAuthentication.SSL
            Else
                mAddressBook.SmtpAuthenticationType = enumSMTPAuthentication.Basic
            End If
        Else
            mAddressBook.SmtpAuthenticationType = enumSMTPAuthentication.None
        End If
        mAddressBook.UserName = txtLogin.Text
        ' The password is re-encrypted only after the user has entered the field. Otherwise the
        ' value already in the file is kept as it is.
        If txtPassword.Tag.ToString() = gcDirtyPassword Then
            Dim Content As String = txtPassword.Text
            Try
                Dim Aes As Security.Cryptography.Aes = Security.Cryptography.Aes.Create()
                Dim Buffer As Byte() = System.Text.Encoding.UTF8.GetBytes(Content)
                Dim stream As New IO.MemoryStream
                ' Key and IV come from the same derivation in sequence: first KeySize/8 bytes,
                ' then BlockSize/8 bytes. With the defaults that is 32 and then 16. Decryption
                ' must draw them in the same order and sizes.
                Dim kgen As New Security.Cryptography.Rfc2898DeriveBytes(EncryptionKeys.Passphrase, EncryptionKeys.Salt)
                Dim encryptor As New Security.Cryptography.CryptoStream(stream, _
                                                                        Aes.CreateEncryptor( _
                                                                        kgen.GetBytes(CInt(Aes.KeySize / 8)), _
                                                                        kgen.GetBytes(CInt(Aes.BlockSize / 8))), _
                                                                        Security.Cryptography.CryptoStreamMode.Write)
                encryptor.Write(Buffer, 0, Buffer.Length)
                ' Close flushes the final padded block, so the stream must be closed before
                ' ToArray.
                encryptor.Close()
                Dim result As Byte() = stream.ToArray
                stream.Close()
                ' Base64 keeps the ciphertext storable as XML text.
                mAddressBook.Password = Convert.ToBase64String(result)
            Catch ex As Exception
            End Try
        End If
        mAddressBook.SenderAddress = txtFromAddress.Text
        mAddressBook.SenderName = txtFromName.Text
        mAddressBook.ToAddress = txtTo.Text
        mAddressBook.Subject = txtSubject.Text
        mAddressBook.MessageTemplate = txtMessage.Text.Replace(vbNewLine, gcMessageTemplate)


        mAddressBook.ToFile("mailer")

        m_DirtyData = False
    End Sub

#End Region

#Region "Обработка событий элементов управления"
    Private Sub chkAuthentication_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAuthentication.CheckedChanged
        ' The login, password and SSL boxes are all inside this panel, so one switch enables or
        ' disables them together.
        pnlAuthentication.Enabled = chkAuthentication.Checked
        m_DirtyData = True
    End Sub


    Private Sub txtPassword_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Enter
        ' Only the first entry after a load clears the placeholder and switches to masked input.
        ' Later entries keep what was typed.
        If txtPassword.Tag.ToString() = String.Empty Then
            txtPassword.Text = String.Empty
            txtPassword.Tag = gcDirtyPassword
            txtPassword.UseSystemPasswordChar = True
            txtPassword.ForeColor = SystemColors.WindowText
        End If
    End Sub

    Private Sub txtPassword_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.Leave
        If txtPassword.Tag.ToString() = gcDirtyPassword Then
            ' Leaving the box empty restores the placeholder and marks it untouched, so saving
            ' keeps the stored password.
            If txtPassword.Text.Length = 0 Then
                txtPassword.Tag = String.Empty
                txtPassword.UseSystemPasswordChar = False
                txtPassword.ForeColor = SystemColors.ControlDark
                txtPassword.Text = ResourceStrings.GetText246()
            End If
        End If
    End Sub

    Private Sub cmdTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTest.Click
        ' Saves first, so that the file holds the values on screen before the test sender starts.
        SaveConfiguration()
        Dim HelpProcess As Process
        Dim Info As ProcessStartInfo

        Try
            Info = New System.Diagnostics.ProcessStartInfo

            With Info
                .UseShellExecute = True
                .WorkingDirectory = Environment.CurrentDirectory
                .FileName = IO.Path.Combine(m_Settings.ApplicationPath, "MTestMailper.exe")
                .Arguments = String.Format("nc531dd1e77272e45cbec50e2.ne0413d9e9e01385a4fdd646,0", _
                                           "nc531dd1e77272e45cbec50e2.n0ac01a82ae7fc16ed872edc2")

                Try

                    HelpProcess = Process.Start(Info)

                Catch startError As System.ComponentModel.Win32Exception

                End Try
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub ChildrenTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServerName.TextChanged, _
                                                                                       txtPort.TextChanged, _
                                                                                        txtLogin.TextChanged, _
                                                                                        txtPassword.TextChanged, _
                                                                                       txtFromAddress.TextChanged, _
                                                                                       txtFromName.TextChanged, _
                                                                                         txtTo.TextChanged, _
                                                                                         txtSubject.TextChanged, _
                                                                                         txtMessage.TextChanged, chkSSL.CheckedChanged
        ' The same flag also covers chkSSL, which sits in this shared handler.
        m_DirtyData = True
    End Sub

    Private Sub ValidateTextBoxInput(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerName.KeyPress, _
                                                                                                       txtLogin.KeyPress, _
                                                                                                       txtFromAddress.KeyPress, _
                                                                                                       txtFromName.KeyPress, _
                                                                                                         txtTo.KeyPress, _
                                                                                                         txtSubject.KeyPress, _
                                                                                                         txtMessage.KeyPress, txtPassword.KeyPress
        Dim Chars() As Char
        Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Chars = New Char(0) {}
        Chars(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?". The password box is included, so the same applies to passwords.
        Dim ValidChar As Char = Chr(Enc.GetBytes(Chars)(0))

        If e.KeyChar <> ValidChar Then e.KeyChar = ValidChar

    End Sub
#End Region

End Class
