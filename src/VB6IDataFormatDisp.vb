''' <summary>
''' Classic IDataFormatDisp name mapped onto VB6StdDataFormat, adding no members.
''' </summary>
<VB6Object("StdFormat.IDataFormatDisp")>
<VB6Translate("VB6StdDataFormat", VB6WarningID.None)>
Public Class VB6IDataFormatDisp
    Inherits VB6StdDataFormat
End Class
