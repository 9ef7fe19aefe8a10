' A COM-visible WinForms user control that edits one PBX record inside a settings host, where the
' record is picked by a tree key such as "PBX_12". The host first calls Init, which stores the
' settings object and reads the connection string. It then calls Show to load the record, and
' routes toolbar, popup and label-edit events through the public methods that take a key. Loading
' opens one SqlConnection, fills the tariff, plane and country lists, copies the PBX fields into
' the controls, then refreshes the equipment advice and the observer-profile status. Other modules
' are reached late-bound through CallByName on objects the host supplies, and their ByRef argument
' arrays are copied back into fields afterwards.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports tsAdmApplets.Obneren.DAL
Imports tsSettingsModule

<ComClass(PBXEdit.ClassId, PBXEdit.InterfaceId, PBXEdit.EventsId)> _
Partial Public Class PBXEdit
    Inherits UserControl

    ''' <summary>
    ''' These three GUIDs feed the ComClass attribute and fix the class, interface and event
    ''' identities that COM clients bind to, so changing them invalidates existing registrations.
    ''' </summary>
    Public Const ClassId As String = "ddad7150-178e-4342-9950-c0996099b5f5"
    Public Const InterfaceId As String = "340430df-99be-420a-9ca9-34a2e8f31070"
    Public Const EventsId As String = "c86fcde9-b81b-415a-a61c-fece797ff262"

    ''' <summary>
    ''' Shadows hides the inherited Click so COM clients see a parameterless event, which
    ''' PBXEdit_Click raises.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    '-----------------------------------------
    ' Local variables
    '-----------------------------------------
    Private frmSettings As SetupSettings
    ''' <summary>
    ''' Set in Init. Each database method opens its own connection from this string, so Init must
    ''' run before Show or any handler that touches the database.
    ''' </summary>
    Private mConnectionString As String
    ''' <summary>
    ''' Parsed from the node key in Show. Late-bound calls receive it in an argument array and may
    ''' write a new value back into it.
    ''' </summary>
    Private mNodeID As Integer
    ''' <summary>
    ''' Nothing when no profile file points at this PBX. The observer link handler reads its
    ''' ProfileName.
    ''' </summary>
    Private mProfileData As ObserverItem
    ''' <summary>
    ''' Set by the change handlers and cleared at the end of a load or after a successful save.
    ''' </summary>
    Private mDirty As Boolean = False
    ''' <summary>
    ''' True while Show is loading, so AutoSave does not write half-loaded values back.
    ''' </summary>
    Private mLoadingData As Boolean = False
    '-----------------------------------------

    Public Sub New()
        InitializeComponent()

        ' The shared key-press handler is attached to every free-text box and editable combo that
        ' holds user-typed text.
        AddHandler txtName.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler txtTelephone.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler txtEmail.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler txtContact.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler txtAddress.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler cmbRegion.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler cmbLongDistanceCode.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler cmbInternationalCode.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress
        AddHandler cmbCountry.KeyPress, AddressOf CommonHandlers.FixEncodingKeyPress

        Me.OnCreateControl()

        AddHandler lnkAdvancedSettings.LinkClicked, AddressOf lnkAdvancedSettings_LinkClicked
        AddHandler lnkEquipmentAdvice.LinkClicked, AddressOf lnkEquipmentAdvice_LinkClicked
        AddHandler cmdChooseType.Click, AddressOf cmdChooseType_Click
    End Sub

#Region "COM Registration"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and hands the control-specific registry work to
    ''' ComRegistration.
    ''' </summary>
    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ''' <summary>
    ''' Counterpart of Register, run when the assembly is unregistered for COM.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "Control Properties"
    ''' <summary>
    ''' Re-raises the base Click as the COM-visible Click event; the DoubleClick handler below does
    ''' the same for DblClick.
    ''' </summary>
    Private Sub PBXEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub PBXEdit_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Visible and Enabled pass straight through to the base properties.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible()
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible() = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled()
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled() = value
        End Set
    End Property

    ''' <summary>
    ''' Colours cross the COM boundary as OLE colour integers, and AxFocusHost converts them in both
    ''' directions.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor() = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor())
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor() = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing. The setter always clears the base image and shows an
    ''' information box first when a non-null image is passed.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If Not value Is Nothing Then MsgBox("Background image of UserControl isn't supported. Please, use PictureBox control for displaying images.", MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
#End Region

#Region "Processing control events"
    ''' <summary>
    ''' When the control itself loses focus, AxFocusHost moves focus to its first child control.
    ''' </summary>
    Private Sub PBXEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

#Region "Some Windows Updating"
    ''' <summary>
    ''' Message 7 raises Enter. Message 528 with WParam 513 or 516 raises Enter only if focus is not
    ''' already inside the control. Message 2 disposes the control unless it is already disposed or
    ''' disposing. Every message still reaches the base WndProc afterwards.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = 7 Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = 528 AndAlso (m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516) Then
            If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs)
        ElseIf m.Msg = 2 Then
            If Me.IsDisposed = False And Me.Disposing = False Then Me.Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Each child added to the control is hooked to HandleLeave, so leaving a child can raise the
    ''' control's own leave and validation events.
    ''' </summary>
    Private Sub PBXEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf Me.HandleLeave)
    End Sub

    ''' <summary>
    ''' Acts only when focus has left the whole control. It raises Leave and then, if
    ''' CausesValidation is set, runs Validating. A cancelled validation sends focus back to the
    ''' active child, and otherwise Validated is raised.
    ''' </summary>
    Friend Sub HandleLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus = False Then
            Me.OnLeave(e)

            If Me.CausesValidation Then
                Dim cancelEvts As New CancelEventArgs()
                Me.OnValidating(cancelEvts)
                If cancelEvts.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                    Me.ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub
#End Region

#End Region

#Region "Manadge from applet manager"
    ''' <summary>
    ''' DirectCast throws if the host passes anything other than a SetupSettings instance. The
    ''' connection string is read from an option whose name is resolved at run time.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        frmSettings = DirectCast(pSettings, SetupSettings)
        mConnectionString = CStr(frmSettings.GetOption(StringResolver.DecodeString(1237675709)))
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function

    ''' <summary>
    ''' The Like pattern "PBX_*" matches any key that starts with "PBX_", and only those keys open
    ''' the context menu at the cursor position.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        If Key Like "PBX_*" Then
            mnuTreeContext.Show(Cursor.Position)
        End If
    End Function

    ''' <summary>
    ''' The key is compared case-insensitively. "FORWARD" reloads the record and "APPLY" saves it,
    ''' and both return True. Any other key returns False so the host can handle it itself.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case UCase(Key)
            Case "FORWARD"
                LoadCurPBXByNode()
            Case "APPLY"
                SaveCurPBX()
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' RenameNode returns True on success, so Cancel is set to True only when the rename fails.
    ''' Keys that are not PBX keys leave Cancel as it was.
    ''' </summary>
    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Boolean, ByVal NewString As String) As Boolean
        If Key Like "PBX_*" Then
            Cancel = Not RenameNode(Key, NewString)
        End If
    End Function

    ''' <summary>
    ''' True for any "PBX_" key. Every other key falls through to the default False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like "PBX_*" Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Hiding is allowed only while a country is entered; text made only of spaces counts as empty
    ''' after Trim.
    ''' </summary>
    Public Function CanHide() As Boolean
        Return (cmbCountry.Text.Trim.Length > 0)
    End Function

    ''' <summary>
    ''' The key "PBX_12" gives Substring(4) = "12", which is implicitly converted so mNodeID becomes
    ''' 12. A non-numeric tail throws here and is shown by the Catch. The Finally clears
    ''' mLoadingData even when loading fails and the method returns early.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor

            mNodeID = Key.Substring(4)
            Dim btnIndex As Integer = 1

            frmSettings.AddButton("Apply", String.Empty, btnIndex)
            frmSettings.AddButton("APPLY", ResourceStrings.GetText223(), 16)
            mLoadingData = True

            ' load pbx
            If LoadCurPBXByNode() = False Then
                Return False
            End If
            EnsureTariffs()

            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            mLoadingData = False
        End Try
    End Function

    Public Function IsSearchSupported() As Boolean
        Return False
    End Function
#End Region

#Region "Some help functions"
    Private Sub EnsurePlanes()
    End Sub

    Private Sub EnsureTariffs()

    End Sub

    ''' <summary>
    ''' Reads ID late-bound from each list item and returns the index of the first match. For
    ''' example, items with IDs 1, 5 and 7 and ID 5 give index 1. If no item matches the result is
    ''' -1, and an item without an ID member throws.
    ''' </summary>
    Private Function GetComboBoxIndex(ByVal c As ComboBox, ByVal ID As Integer) As Integer
        For Each res As Object In c.Items
            If res.ID = ID Then
                Dim ind As Integer = c.Items.IndexOf(res)
                Return ind
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Any repository error is swallowed, which leaves the combo bound to its previous data source.
    ''' </summary>
    Private Sub InitTariffs(ByVal con As SqlConnection)
        Try
            Dim tarifs As New TarifRepository(con)
            cmbTarif.DataSource = tarifs.GetAllTarifs()
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Selects the first plane. When the list is empty, setting SelectedIndex to 0 throws and the
    ''' exception is swallowed.
    ''' </summary>
    Private Sub InitPlanes(ByVal con As SqlConnection)
        Dim pl As New PlaneAccess(con)
        Try
            cmbPlane.DataSource = pl.GetPlanesSummary()
            cmbPlane.SelectedIndex = 0
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Country text may carry a description after a ";". Only the part before the first ";" is used
    ''' as the prefix, so "375; Name" gives "375". The region list holds the codes under that
    ''' prefix, and the region text is trimmed the same way and then matched with FindString, which
    ''' is a prefix match that returns -1 when nothing matches. An empty country leaves the region
    ''' list empty.
    ''' </summary>
    Private Sub InitArea(ByVal con As SqlConnection)
        cmbRegion.Items.Clear()

        Dim cf As String = cmbCountry.Text.Trim

        If cf.IndexOf(";") >= 0 Then cf = cf.Substring(0, cf.IndexOf(";")).Trim

        If cf.Length > 0 Then
            cmbRegion.Items.AddRange(New TelephoneCodeRepository(con).GetCodeInfosByPrefix(0, cf).ToArray)
            If cmbRegion.Text.IndexOf(";") >= 0 Then cmbRegion.Text = cmbRegion.Text.Substring(0, cmbRegion.Text.IndexOf(";")).Trim
            If cmbRegion.Text.Length > 0 Then cmbRegion.SelectedIndex = cmbRegion.FindString(cmbRegion.Text)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the country list with the code infos the repository returns for argument 0.
    ''' </summary>
    Private Sub InitCountries(ByVal con As SqlConnection)
        cmbCountry.Items.Clear()
        cmbCountry.Items.AddRange(New TelephoneCodeRepository(con).GetCodeInfos(0).ToArray)
    End Sub

    ' Get Observer profile from profiles dir by Node
    Private Function ExtractObserverFromNode(ByVal nodeId As Integer) As ObserverItem
        ' The first pass lists the "Profile_*.xml" files in the AbonentClient folder and keeps
        ' each file name without its extension as ProfileName. If the folder cannot be listed, the
        ' list stays empty.
        Dim profPath As String = Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder(), "AbonentClient")
        Dim existsProfiles As New List(Of ObserverItem)
        Try
            For Each profileFile As String In Directory.GetFiles(profPath, "Profile_*.xml")
                Dim pName As String = Path.GetFileNameWithoutExtension(profileFile)
                existsProfiles.Add(New ObserverItem With {.ProfileName = pName})
            Next
        Catch
        End Try


        ' The second pass reads the PBXID attribute of Config/PBXAttachment from each profile and
        ' returns the first profile whose value equals nodeId. Files that fail to load or parse,
        ' or that lack the node or attribute, are skipped, and Nothing is returned when no profile
        ' matches.
        For Each item As ObserverItem In existsProfiles
            Try
                Dim doc As New Xml.XmlDocument
                ' With no XmlResolver set, the document does not fetch external DTDs or entities
                ' while loading.
                doc.XmlResolver = Nothing
                doc.Load(Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder(), String.Format("AbonentClient\Profile_{0}.xml", item.ProfileName)))
                Dim pbxId As Integer = CInt(doc.SelectSingleNode("Config/PBXAttachment").Attributes("PBXID").Value)
                If pbxId = nodeId Then Return item
            Catch
            End Try
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' With no linked profile, the link shows the "no observer" text and icon. Otherwise the text
    ''' names the profile and adds the state of the Windows service named "Obneren3AbonentService_"
    ''' plus that name. Running and Stopped each have their own text, and every other status,
    ''' pending states included, shares a third.
    ''' </summary>
    Private Sub LoadObserverStatus()
        mProfileData = ExtractObserverFromNode(mNodeID)

        If mProfileData Is Nothing Then
            LinkLabelHelper.SetLinkText(lnkObserversAdvice, ResourceStrings.GetText192())
            picAdviceIcon.Image = ImageResources.GetBitmap17()

        Else
            Dim adv As String = String.Format(ResourceStrings.GetText193(), mProfileData.ProfileName)

            Select Case ServiceManager.GetServiceStatus("Obneren3AbonentService_" & mProfileData.ProfileName)
                Case ServiceControllerStatus.Running
                    adv &= ", " & ResourceStrings.GetText195()
                Case ServiceControllerStatus.Stopped
                    adv &= ", " & ResourceStrings.GetText196()
                Case Else
                    adv &= ", " & ResourceStrings.GetText194()
            End Select

            LinkLabelHelper.SetLinkText(lnkObserversAdvice, adv)
            picAdviceIcon.Image = ImageResources.GetBitmap11()
        End If
    End Sub

    ''' <summary>
    ''' The order of steps matters. The lists are filled before any field so that the saved
    ''' selections can be matched to items, and the country is set before InitArea because the
    ''' region list is built from it. mDirty is cleared only after every assignment, because each
    ''' assignment fires Control_Changed. Any exception is shown to the user and the method returns
    ''' False.
    ''' </summary>
    Private Function LoadCurPBXByNode() As Boolean
        Using con As New SqlConnection(mConnectionString)
            Try
                con.Open()

                InitTariffs(con)
                InitPlanes(con)
                InitCountries(con)

                Dim reader As New PbxRepository(con)
                Dim pbx As tsAdmApplets.Obneren.DAL.PBX = reader.GetPbx(mNodeID)

                txtName.Text = pbx.Name
                cmbType.Text = pbx.PBXType
                txtAddress.Text = pbx.Address

                txtContact.Text = pbx.Contact
                txtTelephone.Text = pbx.Telephone
                txtEmail.Text = pbx.Email

                cmbLongDistanceCode.Text = pbx.LongDistanceCode
                cmbInternationalCode.Text = pbx.InternationalCode
                cmbCountry.Text = pbx.CountryCode

                ' A saved country is selected by prefix match. If the field is empty, the item
                ' whose Name equals the English name of the current Windows region is selected
                ' instead. Any error here is ignored so the rest of the record still loads.
                Try

                    If cmbCountry.Text.Length > 0 Then
                        cmbCountry.SelectedIndex = cmbCountry.FindString(cmbCountry.Text)
                    Else
                        For Each item As Object In cmbCountry.Items
                            If CType(item, CodeInfo).Name = Globalization.RegionInfo.CurrentRegion.EnglishName Then
                                cmbCountry.SelectedItem = item
                                Exit For
                            End If
                        Next
                    End If
                Catch
                End Try

                cmbRegion.Text = pbx.RegionalCode
                ' An empty regional code becomes "X", so InitArea still tries to match the region
                ' text and never finds it empty.
                If cmbRegion.Text.Length = 0 Then cmbRegion.Text = "X"

                InitArea(con)

                chkCompleteE164.Checked = pbx.CompleteToE164

                chkAutoAddSubscribers.Checked = pbx.AutoCreateAbonents

                ' A saved plane or tariff id that is not in its list gives -1, and the next checks
                ' then fall back to the first item whenever the list has any items.
                cmbPlane.SelectedIndex = GetComboBoxIndex(cmbPlane, pbx.AutoPlaneID)
                cmbTarif.SelectedIndex = GetComboBoxIndex(cmbTarif, pbx.InternalTarifID)

                If cmbPlane.SelectedIndex = -1 AndAlso cmbPlane.Items.Count > 0 Then
                    cmbPlane.SelectedIndex = 0
                End If

                If cmbTarif.SelectedIndex = -1 AndAlso cmbTarif.Items.Count > 0 Then
                    cmbTarif.SelectedIndex = 0
                End If

                mDirty = False
                UpdateAdvice()
                LoadObserverStatus()

                Return True
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText200(), ex.Message))
                Return False
            End Try
        End Using
    End Function
#End Region

    ''' <summary>
    ''' Country and region text are cut at the first ";", so "375; Name" is saved as "375". An empty
    ''' country raises FormatException, which shows its own warning. A missing tariff or plane
    ''' selection throws on the cast and is reported through the generic message. InsertPbx
    ''' returning 0 or less counts as a failure.
    ''' </summary>
    Private Sub SaveCurPBX()
        Cursor.Current = Cursors.WaitCursor
        Using con As New SqlConnection(mConnectionString)
            Try
                con.Open()

                Dim countryCode As String = cmbCountry.Text.Trim
                If countryCode.IndexOf(";") >= 0 Then countryCode = countryCode.Substring(0, countryCode.IndexOf(";")).Trim

                Dim regionCode As String = cmbRegion.Text.Trim
                If regionCode.IndexOf(";") >= 0 Then regionCode = regionCode.Substring(0, regionCode.IndexOf(";")).Trim

                If countryCode.Length = 0 Then
                    Throw New FormatException
                End If

                Dim writer As New PbxRepository(con)

                If writer.InsertPbx(mNodeID, txtName.Text, cmbType.Text, _
                                    cmbLongDistanceCode.Text, _
                                    cmbInternationalCode.Text, regionCode, _
                                    DirectCast(cmbTarif.SelectedItem, Tarif).ID, _
                                    txtContact.Text, txtAddress.Text, _
                                    txtTelephone.Text, txtEmail.Text, countryCode, String.Empty, chkCompleteE164.Checked, chkAutoAddSubscribers.Checked, DirectCast(cmbPlane.SelectedItem, Plane).ID) <= 0 Then
                    Throw New Exception(ResourceStrings.GetText199())
                End If

                mDirty = False

                ' After a successful save the record is read back and its stored name is copied to
                ' the tree node fetched late-bound by key "PBX_" plus the id.
                Dim reader As New PbxRepository(con)
                Dim pbx As tsAdmApplets.Obneren.DAL.PBX = reader.GetPbx(mNodeID)
                Dim treeNode As Object = CallByName(frmSettings.TreeObject, StringResolver.DecodeString(1237648007), CallType.Get, "PBX_" & mNodeID.ToString)
                treeNode.Text = pbx.Name
                pbx = Nothing

            Catch formatEx As FormatException
                MessageBox.Show(ResourceStrings.GetText164(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText198(), ex.Message))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The id is taken from the text after the first "_", so "PBX_12" gives 12. An empty new name
    ''' returns False without touching the database. The node is reselected only when UpdatePbxName
    ''' reports at least one changed row. Exceptions are shown to the user and return False.
    ''' </summary>
    Private Function RenameNode(ByVal key As String, ByVal NewString As String) As Boolean

        Cursor.Current = Cursors.WaitCursor

        Using con As New SqlConnection(mConnectionString)
            Try
                Dim mPBXId As Integer = key.Substring(key.IndexOf("_") + 1) ' from *PBX_id
                If NewString.ToString.Length > 0 Then
                    con.Open()
                    Dim writer As New PbxRepository(con)
                    If writer.UpdatePbxName(mPBXId, NewString) > 0 Then
                        frmSettings.SelectNode(key)
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If

            Catch ex As Exception
                MsgBox(ex.ToString)
                Return False
            End Try
        End Using

        Return True
    End Function

#Region "Control handlers"

    ''' <summary>
    ''' The id goes in an argument array so that a ByRef change made by the late-bound module is
    ''' copied back into mNodeID. Any failure, including a missing module, is ignored.
    ''' </summary>
    Private Sub lnkRestrictionClasses_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRestrictionClasses.LinkClicked
        Try
            Dim moduleObj As Object = frmSettings.GetModuleObj(StringResolver.DecodeString(1237649678))
            Dim args() As Object = {mNodeID}
            CallByName(moduleObj, StringResolver.DecodeString(1237651193), CallType.Method, args)
            mNodeID = CInt(args(0))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only planes with an id above 1 can be edited, and any lower id shows a message instead. The
    ''' editor may return a different id in args(1). The list is then reloaded and that id
    ''' reselected, or -1 if it is no longer present. With no plane selected, the cast throws and
    ''' the outer Catch swallows it.
    ''' </summary>
    Private Sub cmdEditPlane_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditPlane.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim planeId As Integer = DirectCast(cmbPlane.SelectedItem, Plane).ID
            If planeId > 1 Then
                Dim moduleObj As Object = frmSettings.GetModuleObj(StringResolver.DecodeString(1237651172))
                Dim args() As Object = {False, planeId}
                CallByName(moduleObj, StringResolver.DecodeString(1237651156), CallType.Method, args)
                planeId = CInt(args(1))

                Using con As New SqlConnection(mConnectionString)
                    Try
                        con.Open()
                        InitPlanes(con)
                    Catch
                    End Try
                End Using

                cmbPlane.SelectedIndex = GetComboBoxIndex(cmbPlane, planeId)
            Else
                MsgBox(StringResolver.DecodeString(1237651137))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Works like the plane editor but for the tariff. The Long id returned by the editor is
    ''' narrowed with CInt, which throws on overflow, and that exception is swallowed by the outer
    ''' Catch.
    ''' </summary>
    Private Sub btnEditTarif_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEditTarif.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim tarifId As Long = DirectCast(cmbTarif.SelectedItem, Tarif).ID
            If tarifId > 1 Then
                Dim moduleObj As Object = frmSettings.GetModuleObj(StringResolver.DecodeString(1237651108))
                Dim args() As Object = {tarifId}
                CallByName(moduleObj, StringResolver.DecodeString(1237651092), CallType.Method, args)
                tarifId = CLng(args(0))

                Using con As New SqlConnection(mConnectionString)
                    Try
                        con.Open()
                        InitTariffs(con)
                    Catch
                    End Try
                End Using

                cmbTarif.SelectedIndex = GetComboBoxIndex(cmbTarif, CInt(tarifId))
            Else
                MessageBox.Show(ResourceStrings.GetText197(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the country combo rebuilds the region list, so the region choices follow whatever
    ''' country was typed or picked.
    ''' </summary>
    Private Sub cmbCountry_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCountry.Leave
        Using con As New SqlConnection(mConnectionString)
            Try
                con.Open()
                InitArea(con)
            Catch
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Every edit marks the record dirty, including the assignments made while loading, which is
    ''' why LoadCurPBXByNode resets the flag at its end.
    ''' </summary>
    Private Sub Control_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged, txtAddress.TextChanged, txtContact.TextChanged, txtTelephone.TextChanged, txtEmail.TextChanged, cmbLongDistanceCode.TextChanged, cmbInternationalCode.TextChanged, cmbCountry.TextChanged, cmbRegion.TextChanged, cmbPlane.SelectedIndexChanged, cmbTarif.SelectedIndexChanged, chkCompleteE164.CheckedChanged
        mDirty = True
    End Sub

    ''' <summary>
    ''' The default-plane label, combo and edit button are enabled only while auto-adding
    ''' subscribers is checked.
    ''' </summary>
    Private Sub chkAutoAddSubscribers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoAddSubscribers.CheckedChanged
        lblDefaultPlane.Enabled = chkAutoAddSubscribers.Checked
        cmbPlane.Enabled = chkAutoAddSubscribers.Checked
        cmdEditPlane.Enabled = chkAutoAddSubscribers.Checked
        mDirty = True
    End Sub

    ''' <summary>
    ''' Saves and refreshes the advice only when no load is in progress.
    ''' </summary>
    Private Sub AutoSave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mLoadingData Then
            SaveCurPBX()
            UpdateAdvice()
        End If
    End Sub

    ''' <summary>
    ''' The link data is compared with run-time resolved strings. Two branches select a tree node
    ''' built from mProfileData.ProfileName, and the service branch also uses that name. One branch
    ''' calls a late-bound module and copies back the id and name it returns. Starting the service
    ''' disables the link until tmrRefreshProfile fires.
    ''' </summary>
    Private Sub lnkObserversAdvice_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkObserversAdvice.LinkClicked
        Dim linkData As String = e.Link.LinkData.ToString()
        If linkData = StringResolver.DecodeString(1237651067) Then
            frmSettings.SelectNode(StringResolver.DecodeString(1237651043) & mProfileData.ProfileName)
        ElseIf linkData = StringResolver.DecodeString(1237651027) Then
            Dim moduleObj As Object = frmSettings.GetModuleObj(StringResolver.DecodeString(1237651001))
            Dim args() As Object = {True, mNodeID, txtName.Text}
            CallByName(moduleObj, StringResolver.DecodeString(1237650989), CallType.Method, args)
            mNodeID = CInt(args(1))
            txtName.Text = CStr(args(2))
        ElseIf linkData = StringResolver.DecodeString(1237650971) Then
            frmSettings.SelectNode(StringResolver.DecodeString(1237650959) & mProfileData.ProfileName)
        ElseIf linkData = StringResolver.DecodeString(1237651440) Then
            ServiceManager.StartServiceByName("Obneren3AbonentService_" & mProfileData.ProfileName)
            lnkObserversAdvice.Enabled = False
            tmrRefreshProfile.Start()
        End If
    End Sub

    Private Sub cmbCountry_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbCountry.SelectedIndexChanged
    End Sub

    Private Sub cmbRegion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRegion.SelectedIndexChanged
    End Sub

    Private Sub mnuTreeRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeRefresh.Click
        LoadCurPBXByNode()
    End Sub

    ''' <summary>
    ''' Asks the host tree, late-bound, to run a method whose name is resolved at run time. Failures
    ''' are ignored.
    ''' </summary>
    Private Sub mnuTreeRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeRename.Click
        Try
            CallByName(frmSettings.TreeObject, StringResolver.DecodeString(1237647971), CallType.Method)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The timer fires once: it stops itself, re-enables the link and re-reads the service status.
    ''' </summary>
    Private Sub tmrRefreshProfile_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefreshProfile.Tick
        tmrRefreshProfile.Stop()
        lnkObserversAdvice.Enabled = True
        LoadObserverStatus()
    End Sub

    Private Sub mnuTreeDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeDelete.Click
        NodeEdit.DeleteNodeFromTree(frmSettings, mConnectionString, mNodeID)
    End Sub

#End Region

#Region "Advices Reload ( Tarif )"

    ''' <summary>
    ''' Creates a late-bound COM object by a resolved ProgID. It is initialised with the settings
    ''' connection and application path, both written back after the call, and then given the node
    ''' id. An indexed getter is then queried with 200 to show or hide the equipment advice, and
    ''' with 3 to enable or disable the advanced-settings link. Any failure hides the equipment
    ''' advice and leaves the advanced link in its previous state.
    ''' </summary>
    Private Sub UpdateAdvice()
        Try
            Dim advice As Object = CreateObject(StringResolver.DecodeString(1237647593), String.Empty)

            Dim initArgs() As Object = {frmSettings.SettingsConnection, frmSettings.ApplicationPath}
            CallByName(advice, StringResolver.DecodeString(1237649767), CallType.Method, initArgs)
            frmSettings.SettingsConnection = initArgs(0)
            frmSettings.ApplicationPath = CStr(initArgs(1))

            Dim nodeArgs() As Object = {mNodeID}
            CallByName(advice, StringResolver.DecodeString(1237649756), CallType.Method, nodeArgs)
            mNodeID = CInt(nodeArgs(0))

            If CBool(CallByName(advice, StringResolver.DecodeString(1237649707), CallType.Get, 200)) Then
                LinkLabelHelper.SetLinkText(lnkEquipmentAdvice, ResourceStrings.GetText081())
                lnkEquipmentAdvice.Visible = True
                picAdvice2.Visible = True
            Else
                lnkEquipmentAdvice.Visible = False
                picAdvice2.Visible = False
            End If

            If CBool(CallByName(advice, StringResolver.DecodeString(1237649707), CallType.Get, 3)) Then
                lnkAdvancedSettings.Enabled = True
                Return
            End If
            lnkAdvancedSettings.Enabled = False
        Catch
            lnkEquipmentAdvice.Visible = False
            picAdvice2.Visible = False
        End Try
    End Sub

#End Region


End Class
