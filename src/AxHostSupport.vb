' Makes the font and picture conversion helpers of AxHost, which are protected there, callable
' from other code by deriving from AxHost and forwarding each call unchanged. None of the
' forwarding methods needs an instance.
Imports System.Windows.Forms

Friend Class AxHostSupport
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
        ' The AxHost constructor requires a CLSID string; an empty one is passed because the
        ' shared helpers never use an instance.
        MyBase.New("")
    End Sub

    Public Shared Function GetFontFromIFontDisp(ByVal font As Object) As System.Drawing.Font
        Return System.Windows.Forms.AxHost.GetFontFromIFontDisp(font)
    End Function

    Public Shared Function GetIFontDispFromFont(ByVal font As System.Drawing.Font) As Object
        Return System.Windows.Forms.AxHost.GetIFontDispFromFont(font)
    End Function

    Public Shared Function GetIPictureFromPicture(ByVal image As System.Drawing.Image) As Object
        Return System.Windows.Forms.AxHost.GetIPictureFromPicture(image)
    End Function

    Public Shared Function GetIPictureDispFromPicture(ByVal image As System.Drawing.Image) As Object
        Return System.Windows.Forms.AxHost.GetIPictureDispFromPicture(image)
    End Function

    Public Shared Function GetPictureFromIPicture(ByVal picture As Object) As System.Drawing.Image
        Return System.Windows.Forms.AxHost.GetPictureFromIPicture(picture)
    End Function

    Public Shared Function GetPictureFromIPictureDisp(ByVal picture As Object) As System.Drawing.Image
        Return System.Windows.Forms.AxHost.GetPictureFromIPictureDisp(picture)
    End Function
End Class
