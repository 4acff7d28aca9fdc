' Wraps the Windows Forms WebBrowser so that code written against the SHDocVw browser control's
' members can run on it. Base-class overrides turn each WinForms notification into a call to a
' typed dispatcher that raises the matching event by name; for example, CanGoBackChanged becomes
' CommandStateChange. Methods with no WinForms counterpart, such as ExecWB, Navigate, GetProperty
' and QueryStatusWB, are late-bound onto the underlying ActiveX object through
' Functions.InvokeMethod. Those calls always go through the shadowed ActiveXInstance property,
' which first makes sure that object exists. Layout, drag, help and container members are handed
' to VB6Utils, while several browser-window flags are only stored, and some of them raise their
' On... event when their value changes.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows
Imports System.Drawing
Imports System.IO, System.Security.Permissions
Imports VBLibrary.Events

''' <summary>
''' StatusTextChange is the designer's default event. The VB6Object attribute names the members
''' listed in IgnoreMembers, so the class declares no counterparts for them.
''' </summary>
<DefaultEvent("StatusTextChange")>
<ToolboxItem(True)>
<ToolboxBitmap(GetType(Forms.WebBrowser))>
<VB6Object("SHDocVwCtl.WebBrowser", DefaultMember:="Application", IgnoreMembers:="ExtentX|ExtentY|ViewMode|AutoArrange|NoClientEdge|AlignLeft|NoWebView|HideFileNames|SingleClick|SingleSelection|NoFolders|Transparent|ViewID|Location", TypeLibrary:="SHDocVw", TypeLibraryNamespace:="SHDocVw")>
Public Class VB6WebBrowser : Inherits Forms.WebBrowser : Implements IVB6Control, IClassicDragDrop

#Region "WebBrowser events"

   ''' <summary>
   ''' The overrides and setters further down refer to these events only through name strings passed
   ''' to the dispatchers. Renaming an event here means updating those strings to match.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_BeforeNavigate2)> _
   Public Shadows Event BeforeNavigate2 As VB6BeforeNavigate2EventHandler

   ''' <summary>
   ''' No code in this class names ClientToHostWindow, OnVisible or any of the WindowSet events in a
   ''' dispatcher call.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event ClientToHostWindow As VB6ClientToHostWindowEventHandler

   Public Event CommandStateChange As VB6CommandStateChangeEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DocumentComplete)> _
   Public Event DocumentComplete As VB6DocumentCompleteEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadBegin)> _
   <Obsolete("O evento DownloadBegin não é suportado. Você deve usar o evento FileDownload em seu lugar.")> _
   Public Shadows Event DownloadBegin As VB6EventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_DownloadComplete)> _
   <Obsolete("O evento DownloadComplete não é suportado. Você deve usar o evento FileDownload em seu lugar.")> _
   Public Shadows Event DownloadComplete As VB6EventHandler

   ''' <summary>
   ''' DragDrop and DragOver shadow the WinForms events with different handler types, which lets
   ''' them satisfy IClassicDragDrop.
   ''' </summary>
   Public Shadows Event DragDrop As VB6DragDropEventHandler Implements IClassicDragDrop.DragDrop

   Public Shadows Event DragOver As VB6DragOverEventHandler Implements IClassicDragDrop.DragOver

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
   Public Shadows Event FileDownload As VB6FileDownloadEventHandler

   ''' <summary>
   ''' FileDownload2 is raised in OnFileDownload right after FileDownload, so a subscriber to both
   ''' receives two calls for one download.
   ''' </summary>
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FileDownload)> _
   Public Event FileDownload2 As VB6CancelEventHandler

   ''' <summary>
   ''' GotFocus and LostFocus are raised from OnEnter and OnLeave, not from the WinForms focus
   ''' notifications.
   ''' </summary>
   Public Shadows Event GotFocus As VB6EventHandler

   Public Shadows Event LostFocus As VB6EventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateComplete2)> _
   Public Event NavigateComplete2 As VB6DocumentCompleteEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NavigateError)> _
   <Obsolete("O evento NavigateError não é suportado.")> _
   Public Event NavigateError As VB6NavigateErrorEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_NewWindow2)> _
   Public Event NewWindow2 As VB6NewWindow2EventHandler

   Public Event OnFullScreen As VB6BooleanEventHandler

   Public Event OnMenuBar As VB6BooleanEventHandler

   Public Event OnQuit As VB6EventHandler

   Public Event OnStatusBar As VB6BooleanEventHandler

   Public Event OnTheaterMode As VB6BooleanEventHandler

   Public Event OnToolBar As VB6BooleanEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event OnVisible As VB6BooleanEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateInstantiation)> _
   <Obsolete("O evento PrintTemplateInstantiation não é suportado.")> _
   Public Event PrintTemplateInstantiation As VB6WebBrowserObjectEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrintTemplateTeardown)> _
   <Obsolete("O evento PrintTemplateTeardown não é suportado.")> _
   Public Event PrintTemplateTeardown As VB6WebBrowserObjectEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PrivacyImpactedStateChange)> _
   <Obsolete("O evento PrivacyImpactedStateChange não é suportado.")> _
   Public Event PrivacyImpactedStateChange As VB6BooleanEventHandler

   Public Event ProgressChange As VB6ProgressChangeEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_PropertyChange)> _
   <Obsolete("O evento PropertyChange não é suportado.")> _
   Public Event PropertyChange As VB6StringEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetPhishingFilterStatus)> _
   <Obsolete("O evento SetPhishingFilterStatus não é suportado.")> _
   Public Event SetPhishingFilterStatus As VB6IntegerEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_SetSecureLockIcon)> _
   <Obsolete("O evento SetSecureLockIcon não é suportado.")> _
   Public Event SetSecureLockIcon As VB6IntegerEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusTextChange)> _
   Public Shadows Event StatusTextChange As VB6StringEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TitleChange)> _
   <Obsolete("O evento TitleChange não é suportado.")> _
   Public Event TitleChange As VB6StringEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_UpdatePageStatus)> _
   <Obsolete("O evento UpdatePageStatus não é suportado.")> _
   Public Event UpdatePageStatus As VB6UpdatePageStatusEventHandler

   Public Event Validate As VB6CancelEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_WindowClosing)> _
   <Obsolete("O evento WindowClosing não é suportado.")> _
   Public Event WindowClosing As VB6WindowClosingEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event WindowSetHeight As VB6IntegerEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event WindowSetLeft As VB6IntegerEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event WindowSetResizable As VB6BooleanEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event WindowSetTop As VB6IntegerEventHandler

   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_ObsoleteEvents)> _
   <Obsolete("Os eventos ClientToHostWindow, OnVisible, WindowSetHeight, WindowSetLeft, WindowSetTop, WindowSetWidth, e WindowSetResizable nunca são disparados se o controle estiver dentro de um form .NET.")> _
   Public Event WindowSetWidth As VB6IntegerEventHandler

#End Region

   ''' <summary>
   ''' Treats the incoming pair as a screen point and replaces it in place with the same point in
   ''' this control's client coordinates, using PointToClient. For example, with the control's
   ''' client origin at screen (100, 50), the values (130, 70) become (30, 20).
   ''' </summary>
   Public Sub ClientToWindow(ByRef pcx As Integer, ByRef pcy As Integer)
      Dim ptClient As Point = PointToClient(New Point(pcx, pcy))
      pcx = ptClient.X
      pcy = ptClient.Y
   End Sub

   ''' <summary>
   ''' This is the mouse-move handler handed to VB6Utils.SetDragMode in the DragMode setter. It
   ''' forwards each move to CheckAutomaticDrag.
   ''' </summary>
   Private Sub Control_MouseMoveDD(ByVal sender As Object, ByVal e As MouseEventArgs)
      VB6Utils.CheckAutomaticDrag(Me, e, Nothing)
   End Sub

   Public Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag) Implements IVB6Control.Drag
      VB6Utils.StartDragDrop(Me, action)
   End Sub

   ''' <summary>
   ''' The arguments are packed into one Object array so that pvaOut can be read back from slot 3
   ''' after the late-bound call. Whatever the call leaves in that slot is what the caller's ByRef
   ''' argument receives.
   ''' </summary>
   Public Sub ExecWB(ByVal cmdID As SHDocVw.OLECMDID, ByVal cmdexecopt As SHDocVw.OLECMDEXECOPT, Optional ByVal pvaIn As Object = Nothing, Optional ByRef pvaOut As Object = Nothing)
      Dim args = {cmdID, cmdexecopt, pvaIn, pvaOut}
      Functions.InvokeMethod(ActiveXInstance, "ExecWB", args)
      pvaOut = args(3)
   End Sub

   ''' <summary>
   ''' Late-bound, like the methods below that call InvokeMethod. The result is whatever the ActiveX
   ''' object returns, with no conversion.
   ''' </summary>
   Public Overloads Function GetProperty(ByVal prop As String) As Object
      Return Functions.InvokeMethod(ActiveXInstance, "GetProperty", prop)
   End Function

   ''' <summary>
   ''' An omitted top, width or height arrives as Single.MinValue. VB6Utils.Move receives all four
   ''' values as they are.
   ''' </summary>
   Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue,
                               Optional ByVal width As Single = Single.MinValue,
                               Optional ByVal height As Single = Single.MinValue) Implements IVB6Control.Move
      VB6Utils.Move(Me, left, top, width, height)
   End Sub

   ''' <summary>
   ''' Navigate and Navigate2 call the ActiveX methods directly rather than the WinForms Navigate
   ''' overloads. Optional arguments left out are passed on as Nothing.
   ''' </summary>
   Public Overloads Sub Navigate(ByVal url As String, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
      Functions.InvokeMethod(ActiveXInstance, "Navigate", url, Flags, TargetFrameName, PostData, Headers)
   End Sub

   Public Overloads Sub Navigate2(ByVal URL As Object, Optional ByVal Flags As Object = Nothing, Optional ByVal TargetFrameName As Object = Nothing, Optional ByVal PostData As Object = Nothing, Optional ByVal Headers As Object = Nothing)
      Functions.InvokeMethod(ActiveXInstance, "Navigate2", URL, Flags, TargetFrameName, PostData, Headers)
   End Sub

   ''' <summary>
   ''' Handlers tell the two history buttons apart by the first argument: 2 comes with the CanGoBack
   ''' state and 1 with the CanGoForward state, as raised in the next override.
   ''' </summary>
   Protected Overrides Sub OnCanGoBackChanged(e As EventArgs)
      MyBase.OnCanGoBackChanged(e)
      VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 2, CanGoBack)
   End Sub

   Protected Overrides Sub OnCanGoForwardChanged(e As EventArgs)
      MyBase.OnCanGoForwardChanged(e)
      VB6CommandStateChangeEventDispatcher.Raise(Me, "CommandStateChange", 1, CanGoForward)
   End Sub

   ''' <summary>
   ''' The URL is passed as a string. Nothing is passed in place of the browser-object argument.
   ''' </summary>
   Protected Overrides Sub OnDocumentCompleted(e As WebBrowserDocumentCompletedEventArgs)
      MyBase.OnDocumentCompleted(e)
      VB6DocumentCompleteEventDispatcher.Raise(Me, "DocumentComplete", Nothing, e.Url.ToString())
   End Sub

   Protected Overrides Sub OnEnter(e As EventArgs)
      MyBase.OnEnter(e)
      VB6EventDispatcher.Raise(Me, "GotFocus")
   End Sub

   ''' <summary>
   ''' Both download events are raised only after the base handlers have run. The True and False
   ''' values are fixed and do not come from e.
   ''' </summary>
   Protected Overrides Sub OnFileDownload(e As EventArgs)
      MyBase.OnFileDownload(e)
      VB6FileDownloadEventDispatcher.Raise(Me, "FileDownload", True, False)
      VB6CancelEventDispatcher.Raise(Me, "FileDownload2", False)
   End Sub

   ''' <summary>
   ''' The WinForms HelpRequested handling runs only as a fallback, when VB6Utils.ShowHelp returns
   ''' False. When ShowHelp reports the help as shown, base processing is skipped.
   ''' </summary>
   Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
      If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
         MyBase.OnHelpRequested(e)
      End If
   End Sub

   Protected Overrides Sub OnLeave(e As EventArgs)
      MyBase.OnLeave(e)
      VB6EventDispatcher.Raise(Me, "LostFocus")
   End Sub

   Protected Overrides Sub OnNavigated(e As WebBrowserNavigatedEventArgs)
      MyBase.OnNavigated(e)
      ' Uses FixNullString here, while OnNavigating below checks e.Url against Nothing itself and
      ' substitutes an empty string.
      Dim url = Functions.FixNullString(e.Url)
      VB6DocumentCompleteEventDispatcher.Raise(Me, "NavigateComplete2", Nothing, url)
   End Sub

   Protected Overrides Sub OnNavigating(e As WebBrowserNavigatingEventArgs)
      MyBase.OnNavigating(e)
      Dim url As Object = ""
      If e.Url IsNot Nothing Then url = e.Url.ToString()
      ' In Visual Basic, a property passed to a ByRef parameter is copied back after the call. If
      ' the dispatcher declares its cancel parameter ByRef, a handler's choice is written into
      ' e.Cancel. Otherwise the navigation goes ahead regardless.
      VB6BeforeNavigate2EventDispatcher.Raise(Me, "BeforeNavigate2", Nothing, url, 0, e.TargetFrameName, Nothing, Nothing, e.Cancel)
   End Sub

   Protected Overrides Sub OnNewWindow(e As System.ComponentModel.CancelEventArgs)
      MyBase.OnNewWindow(e)
      ' The same copy-back rule for e.Cancel applies here as in OnNavigating.
      VB6NewWindow2EventDispatcher.Raise(Me, "NewWindow2", Nothing, e.Cancel)
   End Sub

   Protected Overrides Sub OnProgressChanged(e As WebBrowserProgressChangedEventArgs)
      ' Any exception from the base handlers or from the two CInt conversions is swallowed, and
      ' ProgressChange is then not raised. CurrentProgress and MaximumProgress are Long. A value
      ' such as 3000000000 exceeds Integer range and makes CInt throw, so that update is silently
      ' dropped.
      Try
         MyBase.OnProgressChanged(e)
         VB6ProgressChangeEventDispatcher.Raise(Me, "ProgressChange", CInt(e.CurrentProgress), CInt(e.MaximumProgress))
      Catch
      End Try
   End Sub

   Protected Overrides Sub OnStatusTextChanged(e As EventArgs)
      MyBase.OnStatusTextChanged(e)
      ' Raised only after the base handlers run. The text argument is Nothing, not the current
      ' StatusText.
      VB6StringEventDispatcher.Raise(Me, "StatusTextChange", Nothing)
   End Sub

   Protected Overrides Sub OnValidating(e As CancelEventArgs)
      MyBase.OnValidating(e)
      ' The Validate event reaches subscribers through VB6Utils.DispatchValidate, which receives
      ' the same CancelEventArgs the base Validating handlers saw.
      VB6Utils.DispatchValidate(Me, e)
   End Sub

   Public Overloads Sub PutProperty(ByVal prop As String, ByVal Value As Object)
      Functions.InvokeMethod(ActiveXInstance, "PutProperty", prop, Value)
   End Sub

   Public Overloads Function QueryStatusWB(ByVal cmdID As SHDocVw.OLECMDID) As SHDocVw.OLECMDF
      Return CType(Functions.InvokeMethod(ActiveXInstance, "QueryStatusWB", cmdID), SHDocVw.OLECMDF)
   End Function

   ''' <summary>
   ''' Only raises OnQuit. The control is neither closed nor disposed here.
   ''' </summary>
   Public Sub Quit()
      VB6EventDispatcher.Raise(Me, "OnQuit")
   End Sub

   ''' <summary>
   ''' With no Level, the parameterless Refresh runs. Otherwise Level is converted to
   ''' WebBrowserRefreshOption by value, so 0 means Normal, 1 IfExpired, 2 Continue and 3
   ''' Completely. A Level that cannot be converted to the enum throws InvalidCastException.
   ''' </summary>
   Public Overloads Sub Refresh2(Optional ByVal Level As Object = Nothing)
      If Level Is Nothing Then
         Refresh()
      Else
         Refresh(CType(Level, WebBrowserRefreshOption))
      End If
   End Sub

   Public Shadows Sub SetFocus()
      Focus()
   End Sub

   Public Sub ShowBrowserBar(ByVal pvaClsid As Object, Optional ByVal pvarShow As Object = Nothing, Optional ByVal pvarSize As Object = Nothing)
      Functions.InvokeMethod(ActiveXInstance, "ShowBrowserBar", pvaClsid, pvarShow, pvarSize)
   End Sub

   Public Overloads Sub ShowWhatsThis() Implements IVB6Control.ShowWhatsThis
      VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, Me.HelpContextID, Me.WhatsThisHelpID)
   End Sub

   Public Sub ZOrder(Optional ByVal position As Integer = 0) Implements IVB6Control.ZOrder
     VB6Utils.ZOrder(Me, position)
   End Sub

   ''' <summary>
   ''' The two widening conversions let the control be assigned to and from VB6Variant without an
   ''' explicit cast. Both are carried out by VB6Variant's generic helpers.
   ''' </summary>
   Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6WebBrowser
      Return VB6Variant.ConvertToType(Of VB6WebBrowser)(var)
   End Operator

   Public Shared Widening Operator CType(ByVal obj As VB6WebBrowser) As VB6Variant
      Return VB6Variant.ConvertFromType(Of VB6WebBrowser)(obj)
   End Operator

   Public Shadows ReadOnly Property ActiveXInstance As Object
      Get
         ' Assigning RegisterAsDropTarget to itself leaves the drop setting unchanged. But it
         ' writes AllowWebBrowserDrop, whose base setter reaches the underlying browser and
         ' creates it if it does not exist yet. This way the late-bound methods above never start
         ' from a missing ActiveX object while the control can still create one.
         If MyBase.ActiveXInstance Is Nothing Then RegisterAsDropTarget = RegisterAsDropTarget
         Return MyBase.ActiveXInstance
      End Get
   End Property

   ''' <summary>
   ''' AddressBar, Offline, RegisterAsBrowser and Resizable are plain stored values. Nothing in this
   ''' class reads them, and changing them raises no event.
   ''' </summary>
   <Obsolete("A propriedade AddressBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_AddressBar)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property AddressBar As Boolean = True

   <Obsolete("A propriedade Application não é suportada e sempre retorna Nothing.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Application)> _
   ReadOnly Property Application As Object
      Get
         Return "Microsoft Web Browser Control"
      End Get
   End Property

   ''' <summary>
   ''' Busy is the SHDocVw name for the base IsBusy and returns it unchanged.
   ''' </summary>
   Public ReadOnly Property Busy() As Boolean
      Get
         Return MyBase.IsBusy
      End Get
   End Property

   ''' <summary>
   ''' Container reads and moves the control's container through VB6Utils rather than WinForms
   ''' parenting members.
   ''' </summary>
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Overloads Property Container As Object Implements IVB6Control.Container
      Get
         Return VB6Utils.GetControlContainer(Me)
      End Get
      Set(ByVal value As Object)
         VB6Utils.ChangeContainer(Me, value)
      End Set
   End Property

   <Obsolete("A propriedade DataBindings não é suportada e sempre retorna Nothing.")> _
   <VB6Annotation(WarningID:=VB6WarningID.DataBindings)> _
   <Browsable(False)> _
      ReadOnly Property DataBindings As VB6DataBindings
      Get
         Return Nothing
      End Get
   End Property

   ''' <summary>
   ''' The VB6Translate attribute points Document at Document6. Document itself still returns the
   ''' managed HtmlDocument.
   ''' </summary>
   <VB6Translate("Document6", VB6WarningID.None)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public ReadOnly Shadows Property Document As HtmlDocument
      Get
         Return MyBase.Document
      End Get
   End Property

   ''' <summary>
   ''' Reads the Document property of the ActiveX object through reflection with GetProperty
   ''' binding, which returns the raw document object rather than an HtmlDocument. ActiveXInstance
   ''' is read twice here, and each read goes through the creation check above.
   ''' </summary>
   ReadOnly Property Document6 As Object
      Get
         Return ActiveXInstance.GetType().InvokeMember("Document",
                      System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.GetProperty,
                      Nothing, ActiveXInstance, Nothing)
      End Get
   End Property

   ''' <summary>
   ''' DragIcon is stored as a Bitmap. The VB6BinaryProperty attribute describes how a stored
   ''' byte-array value is read into it.
   ''' </summary>
   <DefaultValue(GetType(Icon), Nothing)>
   <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
   Public Shadows Property DragIcon As Bitmap Implements IClassicDragDrop.DragIcon

   <DefaultValue(VBRUN.DragModeConstants.vbManual)> _
   Public Shadows Property DragMode As VBRUN.DragModeConstants Implements IClassicDragDrop.DragMode
      Get
         Return _dragMode
      End Get
      Set(ByVal value As VBRUN.DragModeConstants)
         ' The setter hands the new mode, the backing field and Control_MouseMoveDD to
         ' VB6Utils.SetDragMode. The getter only returns the field, so any change to the stored
         ' mode happens inside that call.
         VB6Utils.SetDragMode(Me, value, _dragMode, AddressOf Control_MouseMoveDD)
      End Set
   End Property
   ''' <summary>
   ''' Backing field for DragMode. It starts at its default, the first value of DragModeConstants.
   ''' </summary>
   Private _dragMode As VBRUN.DragModeConstants

   ReadOnly Property FullName As String
      Get
         ' Builds the running program's path from App6, not from the browser. For example, a Path
         ' of C:\Apps with an EXEName of Viewer gives C:\Apps\Viewer.exe.
         Return IO.Path.Combine(VB6Methods.App6.Path, VB6Methods.App6.EXEName & ".exe")
      End Get
   End Property

   <Obsolete("A propriedade FullScreen não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_FullScreen)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property FullScreen As Boolean
      Get
         Return _fullScreen
      End Get
      Set(ByVal value As Boolean)
         ' OnFullScreen fires only on a real change. Assigning the current value raises nothing,
         ' and the same rule holds for MenuBar, StatusBar, TheaterMode and ToolBar.
         If _fullScreen <> value Then
            _fullScreen = value
            VB6BooleanEventDispatcher.Raise(Me, "OnFullScreen", value)
         End If
      End Set
   End Property
   Private _fullScreen As Boolean

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
      Public Overloads Property Height As Single Implements IVB6Control.Height
      Get
         ' Height, Left, Top and Width are Single values converted by VB6Utils. They hide the
         ' Integer pixel properties of the base Control.
         Return VB6Utils.GetHeight(Me)
      End Get
      Set(ByVal value As Single)
         VB6Utils.SetHeight(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' HelpContextID and WhatsThisHelpID are passed together to VB6Utils.ShowHelp and
   ''' ShowWhatsThisHelp. The control itself does nothing else with them.
   ''' </summary>
   <Category("Help")> <DefaultValue(0)> <Localizable(True)> _
      Public Overloads Property HelpContextID As Integer Implements IVB6Control.HelpContextID
      Get
         Return _HelpContextID
      End Get
      Set(ByVal value As Integer)
         _HelpContextID = value
      End Set
   End Property
   Private _HelpContextID As Integer

   ''' <summary>
   ''' hWnd returns the Integer handle supplied by VB6Utils.GetControlHandle, not the IntPtr Handle.
   ''' </summary>
   ReadOnly Property hWnd As Integer Implements IVB6Control.hWnd
      Get
         Return VB6Utils.GetControlHandle(Me)
      End Get
   End Property

   ReadOnly Property Index As Short Implements IVB6Control.Index
      Get
         Return VB6Utils.GetControlIndex(Me)
      End Get
   End Property

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
      Public Overloads Property Left As Single Implements IVB6Control.Left
      Get
         Return VB6Utils.GetLeft(Me)
      End Get
      Set(ByVal value As Single)
         VB6Utils.SetLeft(Me, value)
      End Set
   End Property

   ''' <summary>
   ''' LocationName is the base DocumentTitle.
   ''' </summary>
   ReadOnly Property LocationName() As String
      Get
         Return DocumentTitle
      End Get
   End Property

   ReadOnly Property LocationURL() As String
      Get
         ' FixNullString handles the case where no page has been loaded and Url is Nothing.
         Return Functions.FixNullString(Url)
      End Get
   End Property

   <Obsolete("A propriedade MenuBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_MenuBar)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property MenuBar As Boolean
      Get
         Return _menuBar
      End Get
      Set(ByVal value As Boolean)
         If _menuBar <> value Then
            _menuBar = value
            VB6BooleanEventDispatcher.Raise(Me, "OnMenuBar", value)
         End If
      End Set
   End Property
   ''' <summary>
   ''' MenuBar starts True, so the first assignment of False raises OnMenuBar with False.
   ''' </summary>
   Private _menuBar As Boolean = True

   Public Overloads Property Name() As String Implements IVB6Control.Name
      Get
         Return MyBase.Name
      End Get
      Set(ByVal value As String)
         MyBase.Name = value
      End Set
   End Property

   ''' <summary>
   ''' NetObject and Object both return this same instance.
   ''' </summary>
   ReadOnly Property NetObject As Forms.WebBrowser
      Get
         Return Me
      End Get
   End Property

   <Obsolete("A propriedade Object não é suportada e sempre retorna uma referência ao próprio controle.")> _
   <VB6Annotation(WarningID:=VB6WarningID.Object)> _
   ReadOnly Property [Object]() As Object
      Get
         Return Me
      End Get
   End Property

   <Obsolete("A propriedade Offline não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Offline)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property Offline As Boolean

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   ReadOnly Property Parent As Object Implements IVB6Control.Parent
      Get
         Return VB6Utils.GetControlParent(Me)
      End Get
   End Property

   ReadOnly Property Path() As String
      Get
         Return VB6Methods.App6.Path
      End Get
   End Property

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
      Public Shadows ReadOnly Property ReadyState As SHDocVw.tagREADYSTATE
      Get
         ' Cast by numeric value. WinForms WebBrowserReadyState and SHDocVw tagREADYSTATE number
         ' the states 0 to 4 in the same order, from uninitialized to complete.
         Return CType(MyBase.ReadyState, SHDocVw.tagREADYSTATE)
      End Get
   End Property

   <Obsolete("A propriedade RegisterAsBrowser não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_RegisterAsBrowser)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property RegisterAsBrowser As Boolean

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Shadows Property RegisterAsDropTarget As Boolean
      Get
         Return AllowWebBrowserDrop
      End Get
      Set(ByVal value As Boolean)
         AllowWebBrowserDrop = value
      End Set
   End Property

   <Obsolete("A propriedade Resizable não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Resizable)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property Resizable As Boolean = True

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property Silent As Boolean
      Get
         Return ScriptErrorsSuppressed
      End Get
      Set(ByVal value As Boolean)
         ScriptErrorsSuppressed = value
      End Set
   End Property

   <Obsolete("A propriedade StatusBar não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_StatusBar)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property StatusBar As Boolean
      Get
         Return _statusBar
      End Get
      Set(ByVal value As Boolean)
         If _statusBar <> value Then
            _statusBar = value
            VB6BooleanEventDispatcher.Raise(Me, "OnStatusBar", value)
         End If
      End Set
   End Property
   ''' <summary>
   ''' StatusBar starts True, and TheaterMode below starts False.
   ''' </summary>
   Private _statusBar As Boolean = True

   <Obsolete("A propriedade TheaterMode não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_TheaterMode)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property TheaterMode As Boolean
      Get
         Return _theaterMode
      End Get
      Set(ByVal value As Boolean)
         If _theaterMode <> value Then
            _theaterMode = value
            VB6BooleanEventDispatcher.Raise(Me, "OnTheaterMode", value)
         End If
      End Set
   End Property
   Private _theaterMode As Boolean

   <Obsolete("A propriedade Toolbar não é suportada. Ela retém o valor atribuído, mas não há efeito algum.")> _
   <VB6Annotation(WarningID:=VB6WarningID.WebBrowser_Toolbar)> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property ToolBar As Integer
      Get
         Return _toolBar
      End Get
      Set(ByVal value As Integer)
         If _toolBar <> value Then
            _toolBar = value
            ' The event reports only whether the new value is nonzero. So changing ToolBar from 1
            ' to 2 raises OnToolBar with True although the on/off state did not change, and
            ' changing it from 2 to 0 raises it with False.
            VB6BooleanEventDispatcher.Raise(Me, "OnToolBar", value <> 0)
         End If
      End Set
   End Property
   ''' <summary>
   ''' ToolBar starts at 1, which counts as shown.
   ''' </summary>
   Private _toolBar As Integer = 1

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property ToolTipText As String Implements IVB6Control.ToolTipText
      Get
         ' The tooltip text is kept by VB6Utils, not in a field of this class.
         Return VB6Utils.GetTooltip(Me)
      End Get
      Set(ByVal value As String)
         VB6Utils.SetTooltip(Me, value)
      End Set
   End Property

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
      Public Overloads Property Top As Single Implements IVB6Control.Top
      Get
         Return VB6Utils.GetTop(Me)
      End Get
      Set(ByVal value As Single)
         VB6Utils.SetTop(Me, value)
      End Set
   End Property

   ReadOnly Property TopLevelContainer() As Boolean
      Get
         ' TopLevelContainer always returns False.
         Return False
      End Get
   End Property

   ReadOnly Property Type() As String
      Get
         ' Type returns the base DocumentType string.
         Return DocumentType
      End Get
   End Property

   <Category("Help")> <DefaultValue(0)> <Localizable(True)> _
   Public Property WhatsThisHelpID As Integer Implements IVB6Control.WhatsThisHelpID
      Get
         Return _WhatsThisHelpID
      End Get
      Set(ByVal value As Integer)
         _WhatsThisHelpID = value
      End Set
   End Property
   Private _WhatsThisHelpID As Integer

   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
      Public Overloads Property Width As Single Implements IVB6Control.Width
      Get
         ' Width, like Height, Left and Top, has no backing field. Each read and write goes
         ' through VB6Utils.
         Return VB6Utils.GetWidth(Me)
      End Get
      Set(ByVal value As Single)
         VB6Utils.SetWidth(Me, value)
      End Set
   End Property
End Class
