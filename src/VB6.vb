''' <summary>
''' Provides Visual Basic 6-friendly wrappers for the Err object and 
''' corresponding error handling features.
''' </summary>
''' <remarks>
''' <para>This class provides a property that can be assigned the Err object.
''' It also provides methods for raising errors and translating exceptions 
''' into Err values.  The following chart lists each Err object property 
''' and gives the closest .NET equivalent (if a direct equivalent exists).
''' </para>
''' <para>
'''   <list type="table" >
'''     <listheader>
'''       <term>VB6 Err Object Property</term>
'''       <description>.NET 2.0 Equivalent</description>
'''     </listheader>
'''     <item>
'''       <term>Clear</term>
'''       <description>VB6Error.Clear()</description>
'''     </item>
'''     <item>
'''       <term>Description</term>
'''       <description>VB6Error.Description</description>
'''     </item>
'''     <item>
'''       <term>HelpContext</term>
'''       <description>VB6Error.HelpContext</description>
'''     </item>
'''     <item>
'''       <term>HelpFile</term>
'''       <description>VB6Error.HelpFile</description>
'''     </item>
'''     <item>
'''       <term>LastDLLError</term>
'''       <description>VB6Error.LastDllError</description>
'''     </item>
'''     <item>
'''       <term>Number</term>
'''       <description>VB6Error.Number</description>
'''     </item>
'''     <item>
'''       <term>Raise</term>
'''       <description>VB6Error.Raise(errNumber As Integer, [source], [description], [helpFile], [helpContextID])</description>
'''     </item>
'''     <item>
'''       <term>Source</term>
'''       <description>VB6Error.Source</description>
'''     </item>
'''   </list>
''' </para>
''' </remarks>
Public Class VB6Error
    ''' <summary>
    ''' Clears the VB6 error object.
    ''' </summary>
    Public Shared Sub Clear()
        ' Resets every property of the shared Err object. This class keeps no error state of its
        ' own, so the reset is also seen by any code that reads Err directly.
        Microsoft.VisualBasic.Err.Clear()
    End Sub

    ''' <summary>
    ''' Returns the VB6 error object as an exception.
    ''' </summary>
    Public Shared Function GetException() As Exception
        ' Raises nothing. It hands back whatever exception Err holds at this moment; the overloads
        ' below build one from an error code.
        Return Microsoft.VisualBasic.Err.GetException
    End Function

    ''' <summary>
    ''' Creates an exception corresponding to an error code and optionally sets the VB6 error object.
    ''' </summary>
    ''' <param name="number">Error code</param>
    ''' <param name="source">Name of the object or application that generated the error</param>
    ''' <param name="description">Description text for the error</param>
    ''' <param name="helpFile">Help file from which additional help on the error condition can be obtained</param>
    ''' <param name="helpContextID">Help context within the help file from which additional help on the error condition can be obtained</param>
    ''' <returns>An exception corresponding to an error code</returns>
    Public Shared Function GetException(ByVal number As Integer, _
            Optional ByVal source As String = "", _
            Optional ByVal description As String = "", _
            Optional ByVal helpFile As String = Nothing, _
            Optional ByVal helpContextID As Object = Nothing) As Exception
        ' Makes the Raise below record the error in Err instead of throwing, so this function
        ' returns normally and the next line can read the exception that Raise built.
        On Error Resume Next
        ' Err is filled from these arguments here, which overwrites any error the caller still had
        ' in Err.
        Microsoft.VisualBasic.Err.Raise(number, source, description, helpFile, helpContextID)
        Return Err.GetException
    End Function

    ''' <summary>
    ''' Creates an exception corresponding to an error code.
    ''' </summary>
    ''' <param name="exception">The optional exception from which to take the error code. If present, the 
    ''' entire exception is returned.</param>
    ''' <param name="number">Error code</param>
    ''' <param name="source">Name of the object or application that generated the error</param>
    ''' <param name="description">Description text for the error</param>
    ''' <param name="helpFile">Help file from which additional help on the error condition can be obtained</param>
    ''' <param name="helpContextID">Help context within the help file from which additional help on the error condition can be obtained</param>
    ''' <returns>An exception corresponding to an error code</returns>
    Public Shared Function GetException(ByVal exception As Exception, ByVal number As Integer, _
            Optional ByVal source As String = "", _
            Optional ByVal description As String = "", _
            Optional ByVal helpFile As String = Nothing, _
            Optional ByVal helpContextID As Object = Nothing) As Exception
        ' The caller's text always wins, because the lookup runs only for Nothing or an empty
        ' string; a description of a single space is kept as it is. For example, number 53 with no
        ' description gives "File not found", while number 53 with "Missing log" keeps "Missing
        ' log".
        If String.IsNullOrEmpty(description) Then
            ' The keys are classic runtime error numbers and the list has gaps (4, 8, 12, 15 and
            ' so on). Any number not listed, including 0, negatives and the 999 raised by
            ' VB6Errors.UnsupportedMember, ends in Case Else.
            Select Case number
                Case 3
                    description = "Return without GoSub"
                Case 5
                    description = "Invalid procedure call"
                Case 6
                    description = "Overflow"
                Case 7
                    description = "Out of memory"
                Case 9
                    description = "Subscript out of range"
                Case 10
                    description = "This array is fixed or temporarily locked"
                Case 11
                    description = "Division by zero"
                Case 13
                    description = "Type mismatch"
                Case 14
                    description = "Out of string space"
                Case 16
                    description = "Expression too complex"
                Case 17
                    description = "Can't perform requested operation"
                Case 18
                    description = "User interrupt occurred"
                Case 20
                    description = "Resume without error"
                Case 28
                    description = "Out of stack space"
                Case 35
                    description = "Sub, Function, or Property not defined"
                Case 47
                    description = "Too many DLL application clients"
                Case 48
                    description = "Error in loading DLL"
                Case 49
                    description = "Bad DLL calling convention"
                Case 51
                    description = "Internal error"
                Case 52
                    description = "Bad file name or number"
                Case 53
                    description = "File not found"
                Case 54
                    description = "Bad file mode"
                Case 55
                    description = "File already open"
                Case 57
                    description = "Device I/O error"
                Case 58
                    description = "File already exists"
                Case 59
                    description = "Bad record length"
                Case 61
                    description = "Disk full"
                Case 62
                    description = "Input past end of file"
                Case 63
                    description = "Bad record number"
                Case 67
                    description = "Too many files"
                Case 68
                    description = "Device unavailable"
                Case 70
                    description = "Permission denied"
                Case 71
                    description = "Disk not ready"
                    ' These Open File Error Messages deal with Text file access in VB/VBA. 
                Case 74
                    description = "Can't rename with different drive"
                Case 75
                    description = "Path/File access error"
                Case 76
                    description = "Path not found"
                Case 91
                    description = "Object variable or With block variable not set"
                Case 92
                    description = "For loop not initialized"
                Case 93
                    description = "Invalid pattern string"
                Case 94
                    description = "Invalid use of Null"
                Case 97
                    description = "Can't call Friend procedure on an object that is not an instance of the defining class"
                Case 98
                    description = _
                        "A property or method call cannot include a reference to a private object, either as " & _
                        "an argument or as a return value"
                Case 160
                    description = "No timer available"
                Case 282
                    description = "No foreign application responded to a DDE initiate"
                Case 285
                    description = "Foreign application won't perform DDE method or operation"
                Case 286
                    description = "Timeout while waiting for DDE response"
                Case 287
                    description = "User pressed Escape key during DDE operation"
                Case 288
                    description = "Destination is busy"
                Case 290
                    description = "Data in wrong format"
                Case 293
                    description = "DDE Method invoked with no channel open"
                Case 294
                    description = "Invalid DDE Link format"
                Case 295
                    description = "Message queue filled; DDE message lost"
                Case 296
                    description = "PasteLink already performed on this control"
                Case 297
                    description = "Can't set LinkMode; invalid LinkTopic"
                Case 298
                    description = "System DLL could not be loaded"
                Case 320
                    description = "Can't use character device names in specified file names"
                Case 321
                    description = "Invalid file format"
                Case 322
                    description = "Cant create necessary temporary file"
                Case 325
                    description = "Invalid format in resource file"
                Case 326
                    ' Here and in several later texts, 'item' is literal text; nothing in this
                    ' method replaces it with a real name.
                    description = "Resource with identifier 'item' not found"
                Case 327
                    description = "Data value named not found"
                Case 328
                    description = "Illegal parameter; can't write arrays"
                Case 335
                    description = "Could not access system registry"
                Case 336
                    description = "Component not correctly registered"
                Case 337
                    description = "Component not found"
                Case 338
                    description = "Component did not run correctly"
                Case 339
                    description = "Object server 'item' not correctly registered or not found (Error 339)"
                Case 340
                    description = "Control array element 'item' doesn't exist"
                Case 341
                    description = "Invalid control array index"
                Case 342
                    description = "Not enough room to allocate control array 'item'"
                Case 343
                    description = "Object not an array"
                Case 344
                    description = "Must specify index for object array"
                Case 345
                    description = "Reached limit: cannot create any more controls on this form"
                Case 360
                    description = "Object already loaded"
                Case 361
                    description = "Can't load or unload this object"
                Case 362
                    description = "Can't unload controls created at design time"
                Case 363
                    description = "Control specified not found"
                Case 364
                    description = "Object was unloaded"
                Case 365
                    description = "Unable to unload within this context"
                Case 366
                    description = "No MDI form available to load"
                Case 367
                    description = "Can't load (or register) ActiveX control: 'item'"
                Case 368
                    description = "The specified file is out of date. This program requires a later version"
                Case 369
                    description = "Operation not valid in a DLL"
                Case 370
                    description = _
                        "The ActiveX Designer's Type Information does not match what was saved. Unable to Load"
                Case 371
                    description = "The specified object can't be used as an owner form for Show"
                Case 378
                    description = "'item' cannot be set while loading"
                Case 379
                    description = "You can't put a Default or Cancel button on a Property Page"
                Case 380
                    description = "Invalid property value"
                Case 381
                    description = "Invalid property-array index"
                Case 382
                    description = "Property Set can't be executed at run time"
                Case 383
                    description = "Property Set can't be used with a read-only property"
                Case 384
                    description = "A form can't be moved or sized while minimized or maximized"
                Case 385
                    description = "Need property-array index"
                Case 387
                    description = "Property Set not permitted"
                Case 388
                    description = "Can't set Visible property from a parent menu"
                Case 389
                    description = "Invalid key"
                Case 393
                    description = "Property Get can't be executed at run time"
                Case 394
                    description = "Property Get can't be executed on write-only property"
                Case 395
                    description = "Cannot use separator bar as menu name for this control"
                Case 396
                    description = "'Item' property cannot be set within a page"
                Case 397
                    description = "Can't load, unload, or set Visible property for top level menus while they are merged"
                Case 398
                    description = "Client Site not available"
                Case 399
                    description = _
                        "You can't put a Default or Cancel button on a User Control unless its DefaultCancel property is set"
                Case 400
                    description = "Form already displayed; can't show modally"
                Case 401
                    description = "Can't show non-modal form when modal form is displayed"
                Case 402
                    description = "Code must close topmost modal form first"
                Case 403
                    description = "MDI forms cannot be shown modally"
                Case 404
                    description = "MDI child forms cannot be shown modally"
                Case 405
                    description = "Unable to show modal form within this context"
                Case 406
                    description = "Non-modal forms cannot be displayed in this host application from an ActiveX DLL"
                Case 419
                    description = "Permission to use object denied"
                Case 422
                    description = "Property not found"
                Case 423
                    description = "Property or method not found"
                Case 424
                    description = "Object required"
                Case 425
                    description = "Invalid object use"
                Case 426
                    description = "Only one MDI Form allowed"
                Case 427
                    description = "Invalid object type; Menu control required"
                Case 428
                    description = "Popup menu must have at least one submenu"
                Case 429
                    description = "Component can't create object or return reference to this object"
                Case 430
                    description = "Class doesn't support Automation"
                Case 432
                    description = "File name or class name not found during Automation operation"
                Case 438
                    description = "Object doesn't support this property or method"
                Case 440
                    description = "Automation error"
                Case 442
                    description = _
                        "Connection to type library or object library for remote process has been lost"
                Case 443
                    description = "Automation object doesn't have a default value"
                Case 444
                    description = "Method not applicable in this context"
                Case 445
                    description = "Object doesn't support this action"
                Case 446
                    description = "Object doesn't support named arguments"
                Case 447
                    description = "Object doesn't support current locale setting"
                Case 448
                    description = "Named argument not found"
                Case 449
                    description = "Argument not optional or invalid property assignment"
                Case 450
                    description = "Wrong number of arguments or invalid property assignment"
                Case 451
                    description = "Object not a collection"
                Case 452
                    description = "Invalid ordinal"
                Case 453
                    description = "Specified not found"
                Case 454
                    description = "Code resource not found"
                Case 455
                    description = "Code resource lock error"
                Case 457
                    description = _
                        "This key is already associated with an element of this collection"
                Case 458
                    description = "Variable uses a type not supported in Visual Basic"
                Case 459
                    description = "This component doesn't support the set of events"
                Case 460
                    description = "Invalid Clipboard format"
                Case 461
                    description = "Method or data member not found"
                Case 462
                    description = _
                        "The remote server machine does not exist or is unavailable"
                Case 463
                    description = "Class not registered on local machine"
                Case 480
                    description = "Can't create AutoRedraw image"
                Case 481
                    description = "Invalid picture"
                Case 482
                    description = "Printer error"
                Case 483
                    description = "Printer driver does not support specified property"
                Case 484
                    description = "Problem getting printer information from the system. " & _
                        "Make sure the printer is set up correctly"
                Case 485
                    description = "Invalid picture type"
                Case 486
                    description = "Can't print form image to this type of printer"
                Case 490
                    description = "Top-level or invalid menu specified as PopupMenu default"
                Case 520
                    description = "Can't empty Clipboard"
                Case 521
                    description = "Can't open Clipboard"
                Case 523
                    description = "The data binding DLL, 'item', could not be loaded"
                Case 524
                    description = "'item'"
                Case 525
                    description = "Data Access Error"
                Case 527
                    description = "The given bookmark was invalid"
                Case 536
                    description = "Could not lock the database"
                Case 537
                    description = "Could not access the desired Column"
                Case 541
                    ' Codes 536 and 541 map to the same text, so the description alone cannot tell
                    ' them apart; use Number for that.
                    description = "Could not lock the database"
                Case 542
                    description = "The row has been deleted since the update was started"
                Case 545
                    description = "Unable to bind to field: 'item'"
                Case 672
                    description = "DataObject formats list may not be cleared or expanded outside of the OLEStartDrag event"
                Case 673
                    description = "Expected at least one argument"
                Case 674
                    description = "Illegal recursive invocation of OLE drag and drop"
                Case 675
                    description = _
                        "Non-intrinsic OLE drag and drop formats used with SetData require Byte array data. " & _
                        "GetData may return more bytes than were given to SetData"
                Case 676
                    description = _
                        "Requested data was not supplied to the DataObject during the OLESetData event"
                Case 688
                    description = "Failure in AsyncRead"
                Case 689
                    description = _
                        "PropertyName parameter conflicts with the PropertyName of an AsyncRead in progress"
                Case 690
                    description = "Can't find or load the required file urlmon.dll"
                Case 693
                    description = "An unknown protocol was specified in Target parameter"
                Case 735
                    description = "Can't save file to TEMP directory"
                Case 744
                    description = "Search text not found"
                Case 746
                    description = "Replacements too long"
                Case Else
                    ' Unlisted numbers still get a non-empty text, so Err.Description is never
                    ' left blank by this overload.
                    description = "(Unknown error description)"
            End Select
        End If
        ' Clear runs first so that HelpFile, HelpContext and anything else left from an earlier
        ' error do not mix with the new number. After this, only Number, Source and Description
        ' carry new values.
        Err.Clear()
        Err.Number = number
        Err.Source = source
        Err.Description = description
        ' The exception argument is returned as given, Nothing included. This overload changes Err
        ' but builds no exception from the number.
        Return exception
    End Function

    ''' <summary>
    ''' Throws a Microsoft Visual Basic 6.0-style exception having the specified description.
    ''' </summary>
    ''' <param name="errNumber">Error code</param>
    ''' <param name="source">Name of object or application that generated the error</param>
    ''' <param name="description">Description text for the error</param>
    ''' <param name="helpFile">Help file from which additional help on the error condition can be obtained</param>
    ''' <param name="helpContextID">Help context within the help file from which additional help on the error condition can be obtained</param>
    Public Shared Sub Raise(ByVal errNumber As Integer, Optional ByVal source As String = "", _
            Optional ByVal description As String = "", Optional ByVal helpFile As String = "", _
            Optional ByVal helpContextID As Object = Nothing)
        ' Unlike GetException, this throws to the caller at once. The helpFile default here is an
        ' empty string, while the GetException overloads default it to Nothing.
        Microsoft.VisualBasic.Err.Raise(errNumber, source, description, helpFile, helpContextID)
    End Sub

    ''' <summary>
    ''' Gets or sets the VB6 Err.Description value.
    ''' </summary>
    Public Shared Property Description() As String
        Get
            ' These properties read and write the same Err object as code that calls Err directly.
            ' A value written here is visible there, and the next Clear or Raise replaces it.
            Return Microsoft.VisualBasic.Err.Description
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.Description = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the VB6 Err.Erl value.
    ''' </summary>
    Public Shared ReadOnly Property Erl() As Integer
        Get
            ' Erl is the number of the last numbered line reached before the error; code without
            ' line numbers gives 0.
            Return Microsoft.VisualBasic.Err.Erl
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the VB6 Err.HelpContext value.
    ''' </summary>
    Public Shared Property HelpContext() As Integer
        Get
            Return Microsoft.VisualBasic.Err.HelpContext
        End Get
        Set(ByVal value As Integer)
            ' GetException(exception, number, ...) clears HelpContext and HelpFile through
            ' Err.Clear, so any value set here before that call is lost.
            Microsoft.VisualBasic.Err.HelpContext = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the VB6 Err.HelpFile value.
    ''' </summary>
    Public Shared Property HelpFile() As String
        Get
            Return Microsoft.VisualBasic.Err.HelpFile
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.HelpFile = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the VB6 LastDllError value.
    ''' </summary>
    Public Shared ReadOnly Property LastDllError() As Integer
        Get
            ' Read-only because the value comes from the last DLL call made, not from code in this
            ' class.
            Return Microsoft.VisualBasic.Err.LastDllError
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the VB6 error number.
    ''' </summary>
    Public Shared Property Number() As Integer
        Get
            ' A value of 0 means no error is currently held in Err.
            Return Microsoft.VisualBasic.Err.Number
        End Get
        Set(ByVal value As Integer)
            Microsoft.VisualBasic.Err.Number = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the VB6 Err.Source value.
    ''' </summary>
    Public Shared Property Source() As String
        Get
            Return Microsoft.VisualBasic.Err.Source
        End Get
        Set(ByVal value As String)
            Microsoft.VisualBasic.Err.Source = value
        End Set
    End Property
End Class

''' <summary>
''' Throws Visual Basic 6-style exceptions for a variety of situations and conditions.
''' </summary>
''' <remarks>
''' In situations where there isn't an exact match of built-in Visual Basic error, 
''' VBErrors methods will fall back on using the Visual Basic 6 error code 5, 
''' "Invalid Procedure"; error code 6, "Overflow"; or error code 13, "Type Mismatch".  
''' These situations include:
''' <list type="bullet">
''' <item>non-integer field widths, precision values, or column positions passed to 
''' formatting functions</item>
''' <item>non-integer value of color specified to PrintObject.Color</item>
''' <item>column specified to PrintObject.Tab or PrintObject are not in ascending 
''' order</item>
''' <item>non-integer array indexes specified to string functions</item>
''' </list>
''' </remarks>
Public Class VB6Errors

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when an existing file that will be opened 
    ''' for an operation is instead some other, unsupported kind of file.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub BadFileMode(Optional ByVal msg As String = Nothing)
        ' Only Nothing selects the default text; an empty string is passed on to Err.Raise
        ' unchanged. Every helper in this class follows the same rule.
        If msg Is Nothing Then
            msg = "Bad file mode"
        End If
        ' Source is left out and filled by Err.Raise. Err.Raise throws, so nothing after this call
        ' runs; the same holds for each helper below.
        Err.Raise(54, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when loading or unloading an object is 
    ''' not permitted.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub CantUnload(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Can't load or unload this object"
        End If
        Err.Raise(361, , msg)
    End Sub

    ''' <summary>
    ''' Throws an exception if a member (property or method) is set to a value that 
    ''' is not supported by .NET.
    ''' </summary>
    ''' <param name="obj">The object on which the member is set.</param>
    ''' <param name="value">The value to which the member will be set.</param>
    ''' <param name="validValue">Any supported value.</param>
    ''' <param name="message">The error message specifying that values are not supported.
    ''' </param>
    Public Shared Sub CheckSupportedValue(ByVal obj As Object, ByVal value As Object, ByVal validValue As Object, ByVal message As String)
        ' Object.Equals treats two Nothing values as equal and otherwise uses the first value's
        ' Equals, so the types must match as well as the values. For example, a boxed Integer 1
        ' against a boxed Long 1 counts as different and reaches UnsupportedMember.
        If Not Object.Equals(value, validValue) Then
            ' This can return without throwing, because UnsupportedMember is silent in design mode
            ' or when ThrowOnUnsupportedMembers is off. A caller must not assume the value was
            ' refused.
            UnsupportedMember(obj, message)
        End If
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when the printer is unavailable.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub DeviceUnavailable(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Device unavailable"
        End If
        Err.Raise(68, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when a value is being divided by 0.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub DivisionByZero(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Division by zero"
        End If
        Err.Raise(11, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when an existing file is created when that 
    ''' file already exists.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub FileAlreadyExists(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "File already exists"
        End If
        Err.Raise(58, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when attempting to open a nonexistent 
    ''' file.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub FileNotFound(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "File not found"
        End If
        Err.Raise(53, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when supplying invalid parameters to an 
    ''' operation, when an operation fails, or when executing an operation of an invalid 
    ''' procedural scene.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub InvalidProcedureCall(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            ' This default differs from the GetException table, which maps 5 to "Invalid procedure
            ' call". Code that compares message text must allow for both.
            msg = "Invalid procedure call or argument"
        End If
        Err.Raise(5, , msg)
    End Sub

    ''' <summary>
    '''     Throws a Visual Basic 6-style exception when a method call to Microsoft .NET 
    '''     fails.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub InvalidPropertyArrayIndex(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            ' This text has no hyphen, unlike the GetException table entry for 381 ("Invalid
            ' property-array index").
            msg = "Invalid property array index"
        End If
        Err.Raise(381, , msg)
    End Sub

    ''' <summary>
    '''     Throws a Visual Basic 6-style exception when an assignment to a VB6 property fails.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub InvalidPropertyValue(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Invalid property value"
        End If
        Err.Raise(380, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when a method or property has failed 
    ''' because it was passed a System.DBNull value.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub InvalidUseOfNull(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Invalid use of Null"
        End If
        Err.Raise(94, , msg)
    End Sub

    ''' <summary>
    ''' Throws the value equivalent to Nothing, which doesn't exist in VB6.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub NullReference(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Object variable or With block variable not set"
        End If
        Err.Raise(91, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style error that indicates a form doesn't support a method.
    ''' </summary>
    ''' <param name="message">The optional VB6 error message.</param>
    Public Shared Sub ObjectDoesntSupportPropertyOrMethod(Optional ByVal message As String = Nothing)
        If message Is Nothing Then
            message = "Object doesn't support this property or method"
        End If
        Err.Raise(438, , message)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when an object is required but 
    ''' not specified.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub ObjectRequired(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Object required"
        End If
        Err.Raise(424, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when insufficient memory prevents a 
    ''' method call from succeeding.
    ''' </summary>
    ''' <param name="message">Optional error message.</param>
    Public Shared Sub OutOfMemory(Optional ByVal message As String = Nothing)
        If message Is Nothing Then
            message = "Out of memory"
        End If
        Err.Raise(7, , message)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when thrown when a result doesn't 
    ''' fit in the resulting datatype.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub Overflow(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Overflow"
        End If
        Err.Raise(6, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception for existing references to nonexistent 
    ''' path objects or presumably nonexistent paths.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub PathNotFound(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Path not found"
        End If
        Err.Raise(76, , msg)
    End Sub

    ''' <summary>
    ''' Thrown if an attempt is made to set a read-only property; specifically, to use 
    ''' the PropSet function on a read-only property.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub ReadOnlyProperty(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            ' This is not the GetException table text for 383, which reads "Property Set can't be
            ' used with a read-only property".
            msg = "Property is read-only"
        End If
        Err.Raise(383, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when an array index is out of bounds.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub SubscriptOutOfRange(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Subscript out of range"
        End If
        Err.Raise(9, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when a method fails due to a file handle 
    ''' failure.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub TooManyFiles(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Too many files"
        End If
        Err.Raise(67, , msg)
    End Sub

    ''' <summary>
    ''' Throws a Visual Basic 6-style exception when a method call or variable assignment 
    ''' has incompatible types.
    ''' </summary>
    ''' <param name="msg">Optional error message.</param>
    Public Shared Sub TypeMismatch(Optional ByVal msg As String = Nothing)
        If msg Is Nothing Then
            msg = "Type mismatch"
        End If
        Err.Raise(13, , msg)
    End Sub

    ''' <summary>
    ''' Handles all unhandled exceptions and displays a Visual Basic 6-style message.
    ''' </summary>
    Friend Shared Sub UnhandledExceptionHandler(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        ' If a debugger was attached when the process was started (commonly termed
        ' "running from the IDE") it will handle any exception at the appropriate time.
        If Not Debugger.IsAttached AndAlso VB6Config.LogFatalErrors Then
            ' Default text for the case where no Exception can be recovered from the event
            ' arguments below.
            Dim stackTrace As String = "(unmanaged exception: unable to provide details)"
            ' ExceptionObject is typed Object and may hold a thrown value that does not derive
            ' from Exception. TryCast, not a direct cast, keeps the handler itself from failing on
            ' such a value.
            Dim exception As Exception = TryCast(e.ExceptionObject, Exception)
            If exception IsNot Nothing Then
                stackTrace = exception.StackTrace
            End If
            ' Only the stack trace is shown, not the message or the exception type. The two Cr
            ' characters put a blank line between the heading and the trace.
            VB6Methods.MsgBox6(String.Format("The application has encountered a fatal error.{0}{1}{2}", ControlChars.Cr, ControlChars.Cr, stackTrace), MsgBoxStyle.Critical, "Fatal error")
        End If
    End Sub

    ''' <summary>
    ''' Throws an exception if a property or method is not supported by .NET.
    ''' </summary>
    ''' <param name="msg">The optional error message to accompany the exception.</param>
    Public Shared Sub UnsupportedMember(ByVal msg As String)
        ' Same as passing Nothing as the object; the message rules are those of the two-argument
        ' overload.
        UnsupportedMember(Nothing, msg)
    End Sub

    ''' <summary>
    ''' Throws an exception if a property or method is not supported by .NET.
    ''' </summary>
    ''' <param name="obj">The object for which the member is not supported (if other 
    ''' than the VBFixedScrollBar).</param>
    ''' <param name="msg">The optional error message to accompany the exception.</param>
    Public Shared Sub UnsupportedMember(ByVal obj As Object, ByVal msg As String)
        ' Never throw if in design mode or if configured not to throw
        If Not VB6Utils.IsDesignMode AndAlso VB6Config.ThrowOnUnsupportedMembers Then
            ' A message with no space is taken as a bare member name and gets a prefix: "Tab"
            ' becomes "Unsupported member: Tab", while "Tab is not supported" is kept. An empty
            ' string has no space either, so it becomes "Unsupported member: ".
            If msg Is Nothing Then
                msg = "Unsupported member"
            ElseIf Not msg.Contains(" ") Then
                msg = "Unsupported member: " & msg
            End If
            ' 999 is not in the GetException table, so passing it there gives "(Unknown error
            ' description)". When the guard above is false this method returns normally, and
            ' callers must cope with that.
            Err.Raise(999, , msg)
        End If
    End Sub

End Class
