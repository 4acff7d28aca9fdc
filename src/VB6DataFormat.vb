' Two empty subclasses register the StdFormat DataFormat and DataFormats object names and inherit
' all behaviour from the VB6Std base types.
Imports VB = Microsoft.VisualBasic

<VB6Translate("VB6StdDataFormat", VB6WarningID.None)>
<VB6Object("StdFormat.DataFormat")>
Public Class VB6DataFormat
    Inherits VB6StdDataFormat
End Class

<VB6Translate("VB6StdDataFormat", VB6WarningID.None)>
<VB6Object("StdFormat.DataFormats")>
Public Class VB6DataFormats
    Inherits VB6StdDataFormats
End Class
