Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Hosts find the control by these GUIDs, so changing them breaks hosts registered against the old
''' values.
''' </summary>
<ComClass(ViewDiagrams.ClassId, ViewDiagrams.InterfaceId, ViewDiagrams.EventsId)> _
Public Class ViewDiagrams

   Public Const ClassId As String = "f95b0cd1-9322-45a5-83f7-c4a8c657beb1"
   Public Const InterfaceId As String = "ba51769b-e305-47b9-a994-a614fcaf5661"
   Public Const EventsId As String = "217bbd0e-19d2-4230-b92c-aa58a18f0cbd"

#Region " ComRegister "
   ''' <summary>
   ''' These run when the assembly is registered or unregistered for COM; keep the two in step.
   ''' </summary>
   <ComRegisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
   Private Shared Sub ComRegister(ByVal t As Type)
      ComRegistration.RegisterControl(t)
   End Sub
   <ComUnregisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
   Private Shared Sub ComUnregister(ByVal t As Type)
      ComRegistration.UnregisterControl(t)
   End Sub
#End Region

#Region " Control's Properties "

   ''' <devdoc>
   '''     Occurs when the control is clicked.
   ''' </devdoc>
   Public Event Click()

   ''' <devdoc>
   '''     Occurs when the control is double-clicked.
   ''' </devdoc>

   Public Event DblClick()

   ''' <summary>
   ''' Forwards the .NET click to a parameterless event that COM hosts can sink.
   ''' </summary>
   Private Sub _Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
      RaiseEvent Click()
   End Sub

   Private Sub OnDblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
      RaiseEvent DblClick()
   End Sub

   ''' <summary>
   ''' Gets or sets a value indicating whether the control is displayed.
   ''' </summary>
   Public Shadows Property Visible() As Boolean
      Get
         ' Redeclared with Shadows so the COM interface exposes it; it only forwards to the base
         ' control.
         Return MyBase.Visible
      End Get
      Set(ByVal value As Boolean)
         MyBase.Visible() = value
      End Set
   End Property

   ''' <summary>
   ''' Gets or sets a value indicating whether the control can respond to user interaction.
   ''' </summary>
   Public Shadows Property Enabled() As Boolean
      Get
         Return MyBase.Enabled
      End Get
      Set(ByVal value As Boolean)
         MyBase.Enabled() = value
      End Set
   End Property
#End Region

#Region " Ambient Properties "

   ''' <summary>
   ''' Gets or sets the foreground color of the control.
   ''' </summary>
   Public Shadows Property ForegroundColor() As Integer
      Get
         ' COM hosts pass colors as OLE color integers, so both directions convert.
         Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
      End Get
      Set(ByVal value As Integer)
         MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
      End Set

   End Property

   ''' <summary>
   ''' Gets or sets the background color for the control.
   ''' </summary>
   Public Shadows Property BackgroundColor() As Integer
      Get
         Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
      End Get
      Set(ByVal value As Integer)
         MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
      End Set

   End Property

   ''' <summary>
   ''' Gets or sets the background image of the control.
   ''' </summary>
   Public Overrides Property BackgroundImage() As System.Drawing.Image
      Get
         ' return a nothing reference to VB6 as there's no BackgroundImage analog;
         ' give an informational pop-up if the user's strongly-named exe tries it.
         Return Nothing
      End Get
      Set(ByVal Value As System.Drawing.Image)
         ' Only a non-Nothing image shows the message; any image assigned is discarded.
         If Not Value Is Nothing Then
            MsgBox("The BackgroundImage property is not a simple value type.", _
               MsgBoxStyle.Information)
         End If

         ' The base image is always cleared, which keeps it in line with the getter returning
         ' Nothing.
         MyBase.BackgroundImage = Nothing
      End Set
   End Property

#End Region

#Region " Custom Properties, Methods & Events "

   ''' <summary>
   ''' Forces the control to invalidate its client area and immediately redraw itself and any child controls.
   ''' </summary>
   Public Overrides Sub Refresh()
      MyBase.Refresh()
   End Sub

#Region " Focus-handling code "

   ' this works around a bug in interop with ocx-in-ocx scenarios
   Private Sub InitGotFocusHandler(ByVal sender As Object, _
      ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
      ' This runs on every visibility change, on hiding as well as showing.
      AxFocusHost.FocusFirstControl(Me)
   End Sub

   <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
   Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      ' Enter is also raised from these window messages; the second case only when focus is not
      ' already inside, so Enter is not raised twice.
      If (m.Msg = 7) Then Me.OnEnter(New EventArgs())
      If (m.Msg = 528) AndAlso (m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516) Then
         If Not ContainsFocus Then OnEnter(New EventArgs())
      End If
      ' The guards keep Dispose from being entered again when it is already running or done.
      If m.Msg = 2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then Me.Dispose()
      MyBase.WndProc(m)
   End Sub
   ' setup better focus-managment among nested controls
   ' (need to do this in each control that might ever contain
   ' another control or controls).
   Private Sub ChildControlAdded(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
      ' Only direct children are hooked here, so that focus moving between them reaches
      ' OnControlLeave.
      AxFocusHost.HookFocusEvents(e.Control, _
         New EventHandler(AddressOf Me.OnControlLeave))
   End Sub
   ' Control Leave event was called when the focus is transferred to a 
   ' child control or child control of a child control
   Friend Sub OnControlLeave(ByVal sender As Object, ByVal e As EventArgs)
      ' if the form or the control really lost the focus, then we can leave
      If Not ContainsFocus Then
         ' raise the real Leave event for the form/user control
         OnLeave(e)
         ' Validation support
         If CausesValidation Then
            Dim args As New System.ComponentModel.CancelEventArgs
            ' raise the Validating event
            OnValidating(args)
            ' if the validation was cancelled,
            ' the focus is put back
            If args.Cancel AndAlso Not (Me.ActiveControl Is Nothing) Then
               ' put the focus back
               Me.ActiveControl.Focus()
            Else
               'raise the real Validated event for the control 
               OnValidated(e)
            End If
         End If
      End If
   End Sub

#End Region

#Region "new events"
   ''' <summary>
   ''' Occurs when the Status-bar text should be changed
   ''' </summary>
   Public Event Status(ByVal StatusText As String)
#End Region

#End Region

   Public Sub ParseMenu(ByVal Key As String)
   End Sub


   ''' <summary>
   ''' Sets font size for the labels
   ''' </summary>
   Public Sub SetFontLabels(ByVal Size As Integer)
   End Sub

   ''' <summary>
   ''' Sets the grid
   ''' </summary>
   Public Sub SetGrid(ByVal HorizontalStyle As Integer, ByVal VerticalStyle As Integer, ByVal DepthStyle As Integer)
   End Sub


   ''' <summary>
   ''' Sets the title
   ''' </summary>
   Public Sub SetTitle(ByVal TitleName As String, ByVal TitleText As String)
      ' The name must match an existing title; the designer creates only "Title1".
      Chart.Titles.Item(TitleName).Text = TitleText
   End Sub

   ''' <summary>
   ''' Adds the serie
   ''' </summary>
   Public Sub AddSerie(ByVal Name As String, ByVal SerieType As Integer)
      ' Names must be unique in the series collection. Any integer is cast to SeriesChartType
      ' without a range check.
      Chart.Series.Add(Name).ChartType = CType(SerieType, SeriesChartType)
   End Sub

   ''' <summary>
   ''' Deletes the serie
   ''' </summary>
   Public Sub DeleteSerie(ByVal Name As String)
      ' The name must match an existing series.
      Chart.Series.Remove(Chart.Series.Item(Name))
   End Sub

   ''' <summary>
   ''' Sets the type of the series
   ''' </summary>
   Public Sub SetType(ByVal SerieType As Integer, Optional ByVal SerieName As String = "")
      ' An empty name applies the type to every series; with no series nothing changes.
      If SerieName = String.Empty Then
         For Each Serie As Series In Chart.Series
            Serie.ChartType = CType(SerieType, SeriesChartType)
         Next
      Else
         Chart.Series.Item(SerieName).ChartType = CType(SerieType, SeriesChartType)
      End If
   End Sub

   ''' <summary>
   ''' Strore Chart to a target file
   ''' </summary>
   Public Sub SaveFile(ByVal FileName As String)
      Dim FileType As ChartImageFormat = ChartImageFormat.Bmp

      ' The check is case-sensitive and exact, so ".PNG", ".jpeg" or an unknown extension keep the
      ' Bmp default.
      If FileName.EndsWith(".bmp") Then
         FileType = ChartImageFormat.Bmp
      ElseIf FileName.EndsWith(".jpg") Then
         FileType = ChartImageFormat.Jpeg
      ElseIf FileName.EndsWith(".emf") Then
         FileType = ChartImageFormat.Emf
      ElseIf FileName.EndsWith(".gif") Then
         FileType = ChartImageFormat.Gif
      ElseIf FileName.EndsWith(".png") Then
         FileType = ChartImageFormat.Png
      ElseIf FileName.EndsWith(".tif") Then
         FileType = ChartImageFormat.Tiff
      End If

      Chart.SaveImage(FileName, FileType)
   End Sub


   ''' <summary>
   ''' Strore Chart to a temporary file
   ''' </summary>
   Public Function SaveTemporary() As String
      ' GetTempFileName already creates an empty .tmp file. The chart goes to a second name with
      ' .png appended, e.g. abc.tmp becomes abc.tmp.png, which SaveFile maps to Png. The caller
      ' handles the returned file.
      Dim TempName As String = Path.GetTempFileName & ".png"
      SaveFile(TempName)
      Return TempName
   End Function


End Class
