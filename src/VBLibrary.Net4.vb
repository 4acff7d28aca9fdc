' Declares the shared contracts of a compatibility layer and contains no executable logic:
' enumerations, delegate signatures and interfaces that other types implement, raise or store. The
' interfaces refer to one another. A bound control reaches its source through
' IVB6BoundControl.RealDataSource, and that source keeps a list of such controls and moves values
' in each direction with UpdateBoundControl and UpdateDataSource. IVB6ComponentContainer and
' IVB6GraphicsContainer both inherit IVB6ControlContainer, so any form-like host also supplies the
' pixel and scale conversions. Many event delegates pass arguments ByRef, so a handler's
' assignments flow back to the code that raised the event.
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<VB6Object("VB6TraceLib.AppTraceOptions")>
Public Enum AppTraceOptions As Integer
    AutoGC = 256
    FastWrite = 512
    IncludeImplicit = 8
    IncludeTerminate = 4
    IndentTrace = 1
    None = 0
    OmitFile = 16
    ShowTime = 2
End Enum

''' <summary>
''' Follows the sender-plus-arguments pattern, and is the type of
''' IVB6SimpleBoundClass.BoundPropertyChanged further down.
''' </summary>
Public Delegate Sub BoundPropertyChangedEventHandler(ByVal sender As Object, ByVal e As BoundPropertyChangedEventArgs)

''' <summary>
''' Friend, so it is visible only inside this assembly. NonClosing is 0, which is the value any
''' uninitialized field of this enum holds.
''' </summary>
Friend Enum FormClosingStatus As Integer
    ClosingByCode = 1
    ClosingByUI = 2
    NonClosing = 0
End Enum

''' <summary>
''' Both events use delegates from the Events namespace whose parameters are all ByRef, so handlers
''' can alter the source, coordinates and state they receive.
''' </summary>
Public Interface IClassicDragDrop
    Event DragDrop As VBLibrary.Events.VB6DragDropEventHandler
    Event DragOver As VBLibrary.Events.VB6DragOverEventHandler
    Property DragIcon As System.Drawing.Bitmap
    Property DragMode As VBRUN.DragModeConstants
End Interface

''' <summary>
''' Indexes and bounds are passed as ParamArray so one signature serves any number of dimensions.
''' For example, GetValue(2, 3) reads a two-dimensional element.
''' </summary>
Public Interface IVB6Array
    Sub Clear()
    Function Clone(ByVal deepCloning As Boolean) As Object
    ''' <summary>
    ''' Brackets are required because GetType is a reserved keyword in Visual Basic.
    ''' </summary>
    Function [GetType]() As System.Type
    Function GetValue(ByVal ParamArray args As Integer()) As Object
    ''' <summary>
    ''' Rank is counted from 1, and both LBound and UBound default to the first dimension when no
    ''' rank is passed.
    ''' </summary>
    Function LBound(Optional ByVal rank As Integer = 1) As Integer
    ''' <summary>
    ''' ReDim is a keyword and so is bracketed. ReDim and ReDimPreserve share the same ParamArray
    ''' bounds shape, one bound per dimension.
    ''' </summary>
    Sub [ReDim](ByVal ParamArray bounds As Integer())
    Sub ReDimPreserve(ByVal ParamArray bounds As Integer())
    ''' <summary>
    ''' The value comes first because a ParamArray parameter must be last in the list.
    ''' </summary>
    Sub SetValue(ByVal value As Object, ByVal ParamArray args As Integer())
    Function UBound(Optional ByVal rank As Integer = 1) As Integer
    ReadOnly Property Rank As Integer
End Interface

''' <summary>
''' DataSource accepts any object, while RealDataSource is typed to the data-source contract that
''' holds the list of bound controls and moves values to and from them.
''' </summary>
Public Interface IVB6BoundControl
    Property BoundValue As Object
    Property DataChanged As Boolean
    Property DataField As String
    Property DataFormat As VB6StdDataFormat
    Property DataFormatValues As String
    Property DataMember As String
    Property DataSource As Object
    Property RealDataSource As IVB6DataSource
End Interface

''' <summary>
''' Lets a container answer, per object, whether that object counts as one of its own constituent
''' parts.
''' </summary>
Public Interface IVB6CanContainControls
    Function IsConstituentControl(ByVal ctrl As Object) As Boolean
End Interface

''' <summary>
''' Index and Parent are read-only through this contract, and only Name can be assigned.
''' </summary>
Public Interface IVB6Component
    ReadOnly Property Index As Short
    Property Name As String
    ReadOnly Property Parent As Object
End Interface

''' <summary>
''' Inheriting IVB6ControlContainer means every implementer also supplies the coordinate
''' conversions, scaling and graphics allocation declared there. Components are exposed twice: as a
''' List of Component and as a standard IContainer.
''' </summary>
Public Interface IVB6ComponentContainer
    Inherits IVB6ControlContainer
    Function EventsAreDisabled() As Boolean
    ReadOnly Property Components6 As System.Collections.Generic.List(Of System.ComponentModel.Component)
    ReadOnly Property ComponentsNET As System.ComponentModel.IContainer
    ReadOnly Property Controls6 As VB6ControlCollection
    ReadOnly Property TooltipControl As System.Windows.Forms.ToolTip
    Property LightweightControls As System.Collections.Generic.List(Of VB6LightweightControl)
End Interface

''' <summary>
''' Inherits Index, Name and Parent from IVB6Component, then adds position, size, help and z-order
''' members.
''' </summary>
Public Interface IVB6Control
    Inherits IVB6Component
    Sub Drag(Optional ByVal action As VBRUN.DragConstants = VBRUN.DragConstants.vbBeginDrag)
    ''' <summary>
    ''' Only left is required. The others default to Single.MinValue, which lets an implementation
    ''' tell an omitted top, width or height from any real coordinate.
    ''' </summary>
    Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
    Sub ShowWhatsThis()
    Sub ZOrder(Optional ByVal position As Integer = 0)
    Property Container As Object
    Property Height As Single
    Property HelpContextID As Integer
    ReadOnly Property hWnd As Integer
    Property Left As Single
    Property ToolTipText As String
    Property Top As Single
    Property WhatsThisHelpID As Integer
    Property Width As Single
End Interface

''' <summary>
''' The To/From pairs convert in opposite directions between pixels and the container's scale.
''' isSize separates a length from a position, and the Y versions also take ignoreMenu.
''' </summary>
Public Interface IVB6ControlContainer
    ''' <summary>
    ''' ReleaseGraphics takes a Graphics of the kind AllocateGraphics returns, so callers pair the
    ''' two calls around their drawing.
    ''' </summary>
    Function AllocateGraphics(Optional ByVal defaultGraphics As System.Drawing.Graphics = Nothing) As System.Drawing.Graphics
    Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single
    Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single
    Sub Invalidate()
    Sub ReleaseGraphics(ByVal gr As System.Drawing.Graphics)
    ''' <summary>
    ''' fromScale and toScale default to -1 when omitted. The same defaults appear on ScaleY.
    ''' </summary>
    Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single
    Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single
    Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer
    Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer
    Property ScaleMode As VBRUN.ScaleModeConstants
    ''' <summary>
    ''' Holds the controls that implement IVB6TransparentControl declared below, which expose hit
    ''' testing and point conversion.
    ''' </summary>
    Property TransparentControls As System.Collections.Generic.List(Of IVB6TransparentControl)
End Interface

Public Interface IVB6CopyProperties
    ''' <summary>
    ''' Takes Object rather than a specific control type, so any implementer decides which source
    ''' types it can copy from.
    ''' </summary>
    Sub CopyFrom(ByVal control As Object)
End Interface

Public Interface IVB6DataEnvironment
    ''' <summary>
    ''' Resolves a data member by name to an untyped object.
    ''' </summary>
    Function GetDataMember(ByVal dataMember As String) As Object
End Interface

''' <summary>
''' Adds one level of indirection: the instance hands out the IVB6DataEnvironment that actually
''' answers GetDataMember.
''' </summary>
Public Interface IVB6DataEnvironmentInstance
    Function GetDataEnvironment() As IVB6DataEnvironment
End Interface

''' <summary>
''' BoundControls is read-only as a property, but it returns a mutable List. The two Update methods
''' each take a single bound control, so values move one control at a time.
''' </summary>
Public Interface IVB6DataSource
    Event DataSourceClose As System.EventHandler
    Event DataSourceOpen As System.EventHandler
    Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
    Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)
    ReadOnly Property BoundControls As System.Collections.Generic.List(Of IVB6BoundControl)
    Property UnderlyingRecordset As Object
End Interface

''' <summary>
''' GetDataMember passes both arguments ByRef, so the implementer can rewrite the requested member
''' name and return the data through the second argument.
''' </summary>
Public Interface IVB6DataSourceClass
    Sub DataMemberChanged(ByVal dataMember As String)
    Sub GetDataMember(ByRef dataMember As String, ByRef Data As Object)
    ReadOnly Property DataMembers As VB6DataMembers
End Interface

''' <summary>
''' Adds explicit registration on top of IVB6DataSource, which gives callers a way to add or drop
''' entries in the inherited BoundControls list.
''' </summary>
Public Interface IVB6DataSourceSimple
    Inherits IVB6DataSource
    Sub AddBoundControl(ByVal ctrl As IVB6BoundControl)
    Sub RemoveBoundControl(ByVal ctrl As IVB6BoundControl)
End Interface

''' <summary>
''' The effects and defaultCursors arguments are ByRef, so the implementer's changes are seen by the
''' caller. OLEStart can also replace the data object it is given.
''' </summary>
Public Interface IVB6DragDropSource
    Sub OLECompleteDrag(ByRef effects As Integer)
    Sub OLEDrag()
    Sub OLEGiveFeedback(ByRef effects As Integer, ByRef defaultCursors As Boolean)
    Sub OLEStart(ByRef data As VB6DataObject, ByRef effects As Integer)
End Interface

Public Interface IVB6FileGetPut
    ''' <summary>
    ''' Read returns the record as Object, and Write supplies none, so the value written comes from
    ''' the implementing object itself. recordNumber is a 64-bit Long.
    ''' </summary>
    Function Read(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean) As Object
    Sub Write(ByVal fileNumber As Integer, ByVal recordNumber As Long, ByVal arrayIsDynamic As Boolean, ByVal stringIsFixedLength As Boolean)
End Interface

Public Interface IVB6FixedString
    ''' <summary>
    ''' Exposes the stored text through a single read-write String property.
    ''' </summary>
    Property Value As String
End Interface

''' <summary>
''' Inheriting IVB6ControlContainer ties these four Scale properties to the same container that
''' performs the ScaleX/ScaleY and pixel conversions.
''' </summary>
Public Interface IVB6GraphicsContainer
    Inherits IVB6ControlContainer
    Property ScaleHeight As Single
    Property ScaleLeft As Single
    Property ScaleTop As Single
    Property ScaleWidth As Single
End Interface

Public Interface IVB6GraphicsSupport
    ''' <summary>
    ''' With arcStart 0.0 and arcEnd 6.283185307179586, which equals 2π radians, the default arc
    ''' spans a full circle. aspect defaults to 1.0.
    ''' </summary>
    Sub Circle(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, ByVal radius As Single, Optional ByVal color As Object = Nothing, Optional ByVal arcStart As Double = 0.0, Optional ByVal arcEnd As Double = 6.283185307179586, Optional ByVal aspect As Single = 1.0F)
    ''' <summary>
    ''' The two Line overloads are chosen by argument count. With three arguments (options, x2, y2),
    ''' or four with an Integer color, this overload is picked, because the other one needs at least
    ''' five. &amp;H80000000 is an Integer literal equal to Integer.MinValue.
    ''' </summary>
    Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Integer = &H80000000)
    Sub Line(ByVal options As VBRUN.GraphicsOptions, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, Optional ByVal color As Object = Nothing)
    ''' <summary>
    ''' The width1 and height1 defaults are Single.MinValue, while width2 and height2 default to -1
    ''' and opcode defaults to vbNop. Only picture, x1 and y1 must be passed.
    ''' </summary>
    Sub PaintPicture(ByVal picture As System.Drawing.Image, ByVal x1 As Single, ByVal y1 As Single, Optional ByVal width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue, Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0, Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1, Optional ByVal opcode As VBRUN.DrawModeConstants = VBRUN.DrawModeConstants.vbNop)
    Function Point(ByVal x As Single, ByVal y As Single) As Integer
    ''' <summary>
    ''' ParamArray of Object allows any number of mixed-type items in one call, including none.
    ''' </summary>
    Sub Print(ByVal ParamArray arguments As Object())
    Sub PSet(ByVal options As VBRUN.GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Object = Nothing)
    ''' <summary>
    ''' ParamArray of Single allows the call with no arguments or with several coordinates.
    ''' </summary>
    Sub Scale(ByVal ParamArray args As Single())
    Function TextHeight(ByVal text As String) As Single
    Function TextWidth(ByVal text As String) As Single
    Property BackColor As System.Drawing.Color
    Property CurrentX As Single
    Property CurrentY As Single
    Property DrawMode As VBRUN.DrawModeConstants
    Property DrawStyle As VBRUN.DrawStyleConstants
    Property DrawWidth As Short
    Property FillColor As System.Drawing.Color
    Property FillStyle As VBRUN.FillStyleConstants
    Property Font As System.Drawing.Font
    Property ForeColor As System.Drawing.Color
    ''' <summary>
    ''' Image is read-only, while Picture can be assigned.
    ''' </summary>
    ReadOnly Property Image As System.Drawing.Image
    Property Picture As System.Drawing.Image
End Interface

Public Interface IVB6HasChildControls
    ''' <summary>
    ''' Returns IEnumerable(Of Object), so callers can only enumerate the children and must cast
    ''' each item themselves.
    ''' </summary>
    Function GetContainedControls() As System.Collections.Generic.IEnumerable(Of Object)
End Interface

Public Interface IVB6HasParentForm
    Property Name6 As String
    ''' <summary>
    ''' The parent is typed to IVB6ComponentContainer, which gives access to its component lists,
    ''' tooltip control and coordinate conversions.
    ''' </summary>
    Property ParentForm As IVB6ComponentContainer
End Interface

Public Interface IVB6SimpleBoundClass
    ''' <summary>
    ''' Uses the delegate declared near the top of this file.
    ''' </summary>
    Event BoundPropertyChanged As BoundPropertyChangedEventHandler
    ''' <summary>
    ''' Returns a Boolean per property name, which gives an implementer a way to refuse a change
    ''' before PropertyChanged is called for that name.
    ''' </summary>
    Function CanPropertyChange(ByVal propertyName As String) As Boolean
    Sub PropertyChanged(ByVal propertyName As String)
End Interface

''' <summary>
''' Instances are held in IVB6ControlContainer.TransparentControls. ContainsPoint answers hit tests,
''' and ToClientPoint converts a point into the control's own coordinates.
''' </summary>
Public Interface IVB6TransparentControl
    Function ContainsPoint(ByVal pt As System.Drawing.Point) As Boolean
    Function IsTransparent() As Boolean
    Function ToClientPoint(ByVal pt As System.Drawing.Point) As System.Drawing.Point
    Property IsBackgroundControl As Boolean
End Interface

Public Interface IVB6UserControl
    ReadOnly Property BoundControls As System.Collections.Generic.List(Of IVB6BoundControl)
    Property ObjectIsInitializing As Boolean
    Property AcceptButton As System.Windows.Forms.IButtonControl
    Property AutoRedraw As Boolean
    Property CancelButton As System.Windows.Forms.IButtonControl
    ''' <summary>
    ''' Takes Object, unlike IVB6DataSource.UpdateDataSource, which takes an IVB6BoundControl.
    ''' </summary>
    Sub UpdateDataSource(ByVal ctrl As Object)
End Interface

''' <summary>
''' No values are given, so Unknown = 0, Bitmap = 1, Icon = 2 and Cursor = 3. A field that was never
''' assigned reads as Unknown.
''' </summary>
Public Enum ImgFormat
    [Unknown]
    [Bitmap]
    [Icon]
    [Cursor]
End Enum

''' <summary>
''' Carries only an argument object and no sender parameter.
''' </summary>
Public Delegate Sub NotifyEventHandler(ByVal e As VB6NotifyEventArgs)

''' <summary>
''' Let and Set are keywords and so must be bracketed. Implicit values make Let = 0 and Set = 1.
''' </summary>
Public Enum PropertyAssignmentKind
    [Let]
    [Set]
End Enum

''' <summary>
''' Flat is 0, so an unassigned value of this type reads as Flat.
''' </summary>
Public Enum VB6AppearanceConstants As Integer
    Flat = 0
    ThreeD = 1
End Enum

''' <summary>
''' Transparent is 0, so an unassigned value of this type reads as Transparent rather than Opaque.
''' </summary>
Public Enum VB6BackStyleConstants As Integer
    Opaque = 1
    Transparent = 0
End Enum

Public Delegate Sub VB6BeforeResizeEventHandler(ByVal control As Object, ByVal resizeOptions As VB6SSResizeOptions)

''' <summary>
''' The numbering does not follow the names. ByteArray0 to ByteArray2 are 6 to 8, but ByteArray3 is
''' 11 and Custom and RequiresDump are 9 and 10, so code must use the names and not arithmetic on
''' ByteArray0.
''' </summary>
Public Enum VB6BinaryFormat As Integer
    Bindings = 5
    ByteArray0 = 6
    ByteArray1 = 7
    ByteArray2 = 8
    ByteArray3 = 11
    Custom = 9
    LongString = 2
    None = 0
    RequiresDump = 10
    ShortString = 1
    StringArray = 3
    StringArray2 = 4
End Enum

Public Enum VB6BorderStyleConstants As Integer
    FixedSingle = 1
    None = 0
End Enum

''' <summary>
''' All four arguments are ByVal, so a handler cannot change the values the caller sees.
''' </summary>
Public Delegate Sub VB6ByValMouseEventHandler(ByVal Button As Short, ByVal Shift As Short, ByVal X As Single, ByVal Y As Single)

''' <summary>
''' The single ByRef argument lets a handler replace the event-info object the raiser holds.
''' </summary>
Public Delegate Sub VB6ObjectEventHandler(ByRef evInfo As VB6EventInfo)

''' <summary>
''' Custom is 0, so an unassigned value of this type reads as Custom. NestedPicture (3) is declared
''' before Picture (2).
''' </summary>
Public Enum VB6ResFormat As Integer
    Custom = 0
    LongString = 1
    NestedPicture = 3
    Picture = 2
End Enum

Public Delegate Sub VB6StdDataFormatEventHandler(ByVal dataValue As VB6StdDataValue)

''' <summary>
''' transitionType and duration are ByRef, so a handler can change both before they are used, while
''' tagVariant is passed by value.
''' </summary>
Public Delegate Sub VB6TransitionPrepareEventHandler(ByRef transitionType As ActiveTransition.Constants_TransitionType, ByRef duration As Integer, ByVal tagVariant As Object)

''' <summary>
''' Every member has an explicit, non-sequential value, so each name stays bound to its own number
''' and reordering the list changes nothing.
''' </summary>
Public Enum VB6WarningID As Integer
    AddinsNotSupported = 696
    AddressOfUsedInStandardMethod = 888
    AliasedDeclare = 497
    AliasedPropertyAdded = 625
    AliasedPropertyRequired = 648
    AmbientProperties_MessageReflect = 8712
    AmbientProperties_Palette = 8728
    AmbientProperties_ShowGrabHandles = 8744
    AmbientProperties_ShowHatching = 8760
    AmbientProperties_TextAlign = 8776
    AmbientProperties_UIDead = 8792
    ApiImproperlyUsed = 900
    ''' <summary>
    ''' Values such as 32769 exceed Short.MaxValue (32767), which is why this enum needs its Integer
    ''' base type.
    ''' </summary>
    App_LogEvent = 32769
    App_NonModalAllowed = 32824
    App_OleRequestPendingMsgText = 32868
    App_OleRequestPendingMsgTitle = 32884
    App_OleRequestPendingTimeout = 32900
    App_OleServerBusyMsgText = 32916
    App_OleServerBusyMsgTitle = 32932
    App_OleServerBusyRaiseError = 32948
    App_OleServerBusyTimeout = 32964
    App_RetainedProject = 32856
    App_TaskVisible = 32840
    App_Title = 32788
    App_UnattendedApp = 32804
    Appearance = 5128
    ArgumentWithDifferentNameInPropertySet = 321
    AssignedParamArray = 808
    AssignmentToDefaultFormInstance = 833
    ByrefArgumentInPropertyGet = 260
    ByrefArgumentInPropertyLet = 276
    ByrefArgumentInPropertySet = 292
    ByrefVB6Variant = 980
    Calendar = 4472
    CantUseRefParamsInLambdas = 1144
    ClipControls = 5160
    CommentedAsInvalid = 785
    ComTypeLib = 1761
    ConcatenationInLoop = 1393
    ContextInfo_GetTransaction = 33048
    ConversionPreventsByrefSemantics = 1012
    CreatedAliasedMethod = 529
    CursorsNotSupported = 4424
    DataBindings = 5176
    DataEnvironmentLoadUnload = 1124
    DataGrid_DataFormats = 7172
    DeclareForVisualBasicRuntime = 1272
    DeepCloningMayBeRequired = 994
    DefaultDataEnvironmentReferenceInSameClass = 593
    DefaultFormReferenceInSameForm = 385
    DefaultPropertyWithZeroArguments = 340
    DifferentDefaultValuesInProperties = 356
    DifferentScopeInPropertyLetSet = 305
    DrawMode = 5192
    DTPicker_CallbackKeyDown = 6280
    DTPicker_Format = 6296
    DTPicker_FormatSize = 6312
    Encoder_EncodeScriptFile = 33288
    EraseInsideMethod = 4468
    FileSystemObject_GetStandardStream = 6936
    FileSystemObject_ShareName = 6952
    FixOptionalParams = 961
    FlatScrollBar_Appearance = 6248
    FlatScrollBar_Arrows = 6264
    FontChangedEventHandlerNotInvoked = 440
    FontTransparent = 5208
    ForEachOnMultidimArray = 452
    Frame_BorderStyle = 5480
    GeneratedInferredType = 1857
    GeneratedOverloads = 1841
    GetFontWeight = 481
    GosubInsideFor = 552
    GosubInsideSingleLineIf = 370
    GoSubKeyword = 676
    HasDC = 5224
    hDC = 5240
    IconsNeedConversion = 4436
    IgnoredIfBlock = 580
    ImageList_Draw = 6200
    IMEStatus = 4344
    ImplicitlyDeclared = 1457
    IMTxAS_RecycleSurrogate = 33144
    IMTxAS_SafeRef = 33128
    InnerObjectArrayAssumed = 1028
    InputB = 4132
    Label_WordWrap = 5384
    LeftB = 4164
    LenB = 4180
    LinkError = 4984
    LinkTimeout = 4856
    ListSubItem_ReportIcon = 6168
    ListSubItem_ToolTipText = 6152
    ListView_ColumnHeaderIcons = 6088
    ListView_FlatScrollBar = 6104
    ListView_Ghosted = 6136
    ListView_Picture = 6180
    ListView_TextBackground = 6120
    LoadPicture = 4228
    LoadResData = 4290
    LoadResPicture = 4274
    LoadResString = 4258
    LocalizedResourceFile = 1060
    LSet_Structures = 4456
    MaskEditBox_MaxLength = 6344
    Menu_NegotiatePosition = 5400
    MergedIfs = 1409
    MidB = 4196
    MissingAs = 1377
    MissingGetDefaultMember = 852
    MissingSetDefaultMember = 868
    MonthView_Appearance = 6392
    MonthView_BackColor = 6376
    MonthView_BorderStyle = 6920
    NextStatementMightThrow = 1176
    ''' <summary>
    ''' As 0, None is the value of any unassigned field of this enum.
    ''' </summary>
    None = 0
    ''' <summary>
    ''' Object is a keyword, so this member name must be bracketed.
    ''' </summary>
    [Object] = 5268
    ObjectConstruct_ConstructString = 33108
    ObjectContext_Count = 33064
    ObjectDeserializationCode = 1090
    ObjectPooling = 1106
    ObjectSerializationCode = 1074
    ObjPtr = 4408
    OnErrorGotoZeroInsideLambda = 1160
    Palette = 5288
    PaletteMode = 5304
    ProgressBar_BorderStyle = 5672
    ProgressBar_Negotiate = 5640
    ProgressBar_Orientation = 5656
    ReplaceableDeclare = 1329
    ResumeStatementConvertedToGoto = 1208
    ReturnWithoutGoSubs = 1441
    RichTextBox_AutoVerbMenu = 6612
    RichTextBox_DisableNoScroll = 6568
    RichTextBox_OleObjects = 6584
    RichTextBox_SelPrint = 6600
    RightB = 4212
    SavePicture = 4244
    Screen_FontCount = 32980
    Screen_Fonts = 32996
    Screen_MouseIcon = 33032
    Screen_MousePointer = 33012
    SecurityProperty_GetDirectCreatorName = 33080
    SecurityProperty_GetOriginalCreatorName = 33096
    SetFontWeight = 465
    Slider_ClearSel = 6024
    Slider_SelectRange = 5960
    Slider_SelLength = 5992
    Slider_SelStart = 5976
    Slider_Text = 6328
    Slider_TextPosition = 6008
    SSOption_DblClick = 12296
    SSTab_BackColor = 6532
    SSTab_Picture = 6468
    SSTab_ShowFocusRect = 6404
    SSTab_Style = 6440
    SSTab_TabPicture = 6484
    SSTab_TabsPerRow = 6424
    SSTab_WordWrap = 6452
    StrPtr = 4392
    SuppressWithEventsWithFonts = 424
    TabStrip_DeselectAll = 5928
    TabStrip_HighLighted = 5944
    TabStrip_MultiSelect = 5864
    TabStrip_Separators = 5880
    TabStrip_TabMinWidth = 5896
    TabStrip_TabStyle = 5912
    ToolBar_BorderStyle = 5720
    ToolBar_Change = 5768
    ToolBar_Controls = 5736
    ToolBar_Customize = 5816
    ToolBar_DisabledImageList = 5752
    ToolBar_HotImageList = 5784
    ToolBar_RestoreToolbar = 5848
    ToolBar_SaveToolbar = 5832
    ToolBar_Style = 5800
    TreeView_CreateDragImage = 5704
    TreeView_StartLabelEdit = 6036
    TryCatchNotFunctionallyEquivalent = 1192
    UdtAssignmentToVB6Variant = 1044
    UnableToApplyThreadStatic = 4312
    UnableToAutoDispose = 513
    UnableToExtractBinaryProperty = 664
    UnableToInsertPostCallStatements = 4840
    UnableToInsertPreCallStatements = 4824
    UnableToTranslateCurrentStatement = 824
    UnableToUseTryCatch = 1256
    UnassignedParameter = 1361
    UnknownFixedLengthStringSize = 408
    UnnecessaryInitializeMethod = 1825
    UnnecessaryTerminateMethod = 1345
    UnreachableCode = 1313
    UnreachableCodeRemoved = 1777
    UnreadableProperty = 568
    UnreferencedTypeLib = 2033
    UnsupportedCompileTimeExpression = 772
    UnsupportedControl = 712
    UnsupportedDesigner = 760
    UnsupportedEvent = 948
    UnsupportedMethod = 932
    UnsupportedOnErrorGotoZero = 1240
    UnsupportedProperty = 916
    UnsupportedPropertyPage = 728
    UnsupportedResumeNext = 1224
    UnsupportedUserDocument = 744
    UnusedMember = 1281
    UnusedMemberRecursive = 1297
    UnusedMemberRecursiveRemoved = 1809
    UnusedMemberRemoved = 1793
    UpDown_AutoBuddy = 6232
    UserControl_AccessKeyPress = 8408
    UserControl_AccessKeys = 8328
    UserControl_AsyncRead = 8296
    UserControl_AsyncReadComplete = 8440
    UserControl_AsyncReadProgress = 8424
    UserControl_CancelAsyncRead = 8312
    UserControl_ClipBehavior = 8248
    UserControl_ContainedControls = 8216
    UserControl_DataMembers = 8232
    UserControl_Extender = 8196
    UserControl_GetDataMember = 8456
    UserControl_HitBehavior = 8360
    UserControl_HitTest = 8472
    UserControl_HyperLink = 8376
    UserControl_IgnoredEvent = 8340
    UserControl_MaskColor = 8280
    UserControl_MaskPicture = 8264
    UserControl_PropertyPages = 8392
    UserDocument_ObsoleteProperties = 9000
    UserDocument_Scroll = 8968
    UserDocument_SetViewport = 8984
    UserDocument_ViewportProperties = 9012
    VariableTransformedIntoProperty = 609
    VarPtr = 4376
    WebBrowser_AddressBar = 7976
    WebBrowser_Application = 7992
    WebBrowser_BeforeNavigate2 = 7428
    WebBrowser_DocumentComplete = 7460
    WebBrowser_DownloadBegin = 7476
    WebBrowser_DownloadComplete = 7492
    WebBrowser_FileDownload = 7508
    WebBrowser_FullScreen = 8008
    WebBrowser_MenuBar = 8024
    WebBrowser_NavigateComplete2 = 7444
    WebBrowser_NavigateError = 7528
    WebBrowser_NewWindow2 = 7544
    WebBrowser_ObsoleteEvents = 8136
    WebBrowser_Offline = 8040
    WebBrowser_PrintTemplateInstantiation = 7560
    WebBrowser_PrintTemplateTeardown = 7576
    WebBrowser_PrivacyImpactedStateChange = 7592
    WebBrowser_PropertyChange = 7608
    WebBrowser_RegisterAsBrowser = 8056
    WebBrowser_Resizable = 8072
    WebBrowser_SetPhishingFilterStatus = 7624
    WebBrowser_SetSecureLockIcon = 7640
    WebBrowser_StatusBar = 8088
    WebBrowser_StatusTextChange = 7656
    WebBrowser_TheaterMode = 8104
    WebBrowser_TitleChange = 7672
    WebBrowser_Toolbar = 8120
    WebBrowser_UpdatePageStatus = 7944
    WebBrowser_WindowClosing = 7960
End Enum

''' <summary>
''' All four parameters and the return value are 32-bit Integer.
''' </summary>
Public Delegate Function VB6WindowsSubclassWndProc(ByVal hWnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

''' <summary>
''' Description and CancelDisplay are ByRef, so a handler can rewrite the message or set
''' CancelDisplay. The other arguments are read-only copies.
''' </summary>
Public Delegate Sub VB6WinsockErrorEventHandler(ByVal Number As Short, ByRef Description As String, ByVal Scode As Integer, ByVal Source As String, ByVal HelpFile As String, ByVal HelpContext As Integer, ByRef CancelDisplay As Boolean)

''' <summary>
''' Both counts are 32-bit Integer and are passed by value.
''' </summary>
Public Delegate Sub VB6WinsockSendProgressEventHandler(ByVal bytesSent As Integer, ByVal bytesRemaining As Integer)

Namespace Events
''' <summary>
''' Special handler for UserControl.AsyncRead support
''' </summary>
Public Delegate Sub VB6AsyncPropertyEventHandler(ByRef prop As VB6AsyncProperty)

''' <summary>
''' Everything except pDisp is passed ByRef, so a handler can change the request arguments, and
''' setting cancel to True reports that back to the raiser.
''' </summary>
Public Delegate Sub VB6BeforeNavigate2EventHandler(ByVal pDisp As Object, ByRef url As Object,
                                            ByRef flags As Object, ByRef targetFrameName As Object,
                                            ByRef postData As Object, ByRef headers As Object, ByRef cancel As Boolean)

''' <summary>
''' cancel is a ByRef Short here rather than a Boolean as in VB6CancelEventHandler, and newString
''' can be rewritten by the handler.
''' </summary>
Public Delegate Sub VB6AfterLabelEditEventHandler(ByRef cancel As Short, ByRef newString As String)
Public Delegate Sub VB6BooleanEventHandler(ByVal value As Boolean)
Public Delegate Sub VB6ButtonEventHandler(ByVal button As VB6Button)
Public Delegate Sub VB6ButtonMenuEventHandler(ByVal buttonMenu As VB6ButtonMenu)
''' <summary>
''' This and the next three delegates differ only in the ByRef type, giving a handler a way to
''' return a single changed value.
''' </summary>
Public Delegate Sub VB6ByrefBooleanEventHandler(ByRef value As Boolean)
Public Delegate Sub VB6ByrefIntegerEventHandler(ByRef value As Integer)
Public Delegate Sub VB6ByrefShortEventHandler(ByRef value As Short)
Public Delegate Sub VB6ByrefStringEventHandler(ByRef value As String)
''' <summary>
''' Only callbackDate is ByRef, so the handler's result travels back through it.
''' </summary>
Public Delegate Sub VB6CallbackKeyDownEventHandler(ByVal keyCode As Short, ByVal shift As Short, ByVal callbackField As String, ByRef callbackDate As Date)
Public Delegate Sub VB6CancelEventHandler(ByRef cancel As Boolean)
Public Delegate Sub VB6ClientToHostWindowEventHandler(ByRef cx As Integer, ByRef cy As Integer)
Public Delegate Sub VB6ColumnHeaderEventHandler(ByVal header As VB6ColumnHeader)
Public Delegate Sub VB6CommandStateChangeEventHandler(ByVal command As Integer, ByVal enable As Boolean)
Public Delegate Sub VB6ConfigChangedEventHandler(ByVal oldConfigNum As Integer, ByVal newConfigNum As Integer)
Public Delegate Sub VB6DTPickerFormatEventHandler(ByVal callbackField As String, ByRef formattedString As String)
''' <summary>
''' Both Short arguments are ByRef, so the handler can change either one.
''' </summary>
Public Delegate Sub VB6DataEventHandler(ByRef dataErr As Short, ByRef response As Short)
Public Delegate Sub VB6DateClickEventHandler(ByVal dateClicked As Date)
Public Delegate Sub VB6DeviceCancelEventHandler(ByVal deviceType As Integer, ByVal deviceID As Integer, ByVal deviceName As String, ByVal deviceData As Integer, ByRef cancel As Boolean)
Public Delegate Sub VB6DeviceEventHandler(ByVal deviceType As Integer, ByVal deviceID As Integer, ByVal deviceName As String, ByVal deviceData As Integer)
Public Delegate Sub VB6DeviceOtherEventHandler(ByVal deviceType As Integer, ByVal eventName As String, ByVal dataPointer As Integer)
Public Delegate Sub VB6DocumentCompleteEventHandler(ByVal pDisp As Object, ByRef url As Object)
''' <summary>
''' Used by IClassicDragDrop.DragDrop. The ByRef source and coordinates may be reassigned by the
''' handler.
''' </summary>
Public Delegate Sub VB6DragDropEventHandler(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single)
''' <summary>
''' Used by IClassicDragDrop.DragOver, and adds a ByRef state argument.
''' </summary>
Public Delegate Sub VB6DragOverEventHandler(ByRef source As System.Windows.Forms.Control, ByRef x As Single, ByRef y As Single, ByRef state As Short)
Public Delegate Sub VB6EventHandler()
Public Delegate Sub VB6FileDownloadEventHandler(ByVal activeDocument As Boolean, ByRef cancel As Boolean)
Public Delegate Sub VB6FormatSizeEventHandler(ByVal callbackField As String, ByRef size As Short)
Public Delegate Sub VB6GetDataMemberEventHandler(ByRef dataMember As String, ByRef data As Object)
''' <summary>
''' state is a ByRef array, so a handler may fill the existing array or assign a new one that the
''' caller then receives.
''' </summary>
Public Delegate Sub VB6GetDayBoldEventHandler(ByVal startDate As Date, ByVal count As Short, ByRef state As Boolean())
''' <summary>
''' hitResult is ByRef, so the handler reports its answer through it, and x and y may also be
''' changed.
''' </summary>
Public Delegate Sub VB6HitTestEventHandler(ByRef x As Single, ByRef y As Single, ByRef hitResult As Short)
Public Delegate Sub VB6IntegerEventHandler(ByVal value As Integer)
''' <summary>
''' keyCode and shift are ByRef, so a handler's new values replace the ones the caller passed in.
''' </summary>
Public Delegate Sub VB6KeyEventHandler(ByRef keyCode As Short, ByRef shift As Short)
''' <summary>
''' keyAscii is ByRef, so a handler can substitute a different value for the caller to use.
''' </summary>
Public Delegate Sub VB6KeyPressEventHandler(ByRef keyAscii As Short)
Public Delegate Sub VB6LinkExecuteEventHandler(ByRef cmd As String, ByRef cancel As Short)
Public Delegate Sub VB6ListItemEventHandler(ByVal item As VB6ListItem)
Public Delegate Sub VB6ValidationErrorEventHandler(ByRef invalidText As String, ByRef startPosition As Short)
Public Delegate Sub VB6WebBrowserObjectEventHandler(ByVal pDisp As Object)
Public Delegate Sub VB6WindowClosingEventHandler(ByVal isChildWindow As Boolean, ByRef cancel As Boolean)
End Namespace

Namespace Printing
''' <summary>
''' Friend and visible only inside this assembly. The implicit values match the trailing comments,
''' and NoPrint is the default.
''' </summary>
Friend Enum PrinterObjectState
    NoPrint    '0
    SetupPage    '1
    PaintPage    '2
End Enum

End Namespace
