' Stands in for MSCommLib, the serial communications control that VB6MSComm wraps. A serial device:
' a plain stand-in that keeps the values set on it and opens no port.
Namespace MSCommLib
    ''' <summary>
    ''' Keeps every value set on it but opens no port: PortOpen, Output and Break do nothing, Input
    ''' never changes by itself, and OnComm is never raised, unlike the real control, which drives a
    ''' serial port.
    ''' </summary>
    Public Enum HandshakeConstants
        comNone = 0
    End Enum

    Public Enum InputModeConstants
        comInputModeText = 0
    End Enum

    Public Class MSComm
        Public Event OnComm()

        Public Property Break As Boolean
        Public Property CDHolding As Boolean
        Public Property CDTimeout As Integer
        Public Property CommEvent As Short
        Public Property CommID As Integer
        Public Property CommPort As Short = 1
        Public Property CTSHolding As Boolean
        Public Property CTSTimeout As Integer
        Public Property DSRHolding As Boolean
        Public Property DSRTimeout As Integer
        Public Property DTREnable As Boolean = True
        Public Property EOFEnable As Boolean
        Public Property Handshaking As HandshakeConstants
        Public Property InBufferCount As Short
        Public Property InBufferSize As Short = 1024
        Public Property Input As Object = ""
        Public Property InputLen As Short
        Public Property InputMode As InputModeConstants
        Public Property Interval As Integer
        Public Property NullDiscard As Boolean
        Public Property OutBufferCount As Short
        Public Property OutBufferSize As Short = 512
        Public Property Output As Object
        Public Property ParityReplace As String = "?"
        Public Property PortOpen As Boolean
        Public Property RThreshold As Short
        Public Property RTSEnable As Boolean
        Public Property Settings As String = "9600,n,8,1"
        Public Property SThreshold As Short

        Public Sub AboutBox()
        End Sub
    End Class
End Namespace
