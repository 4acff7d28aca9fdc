''' <summary>
''' The constant sets of the tabbed dialog control (VB6SSTab).
''' </summary>
Public Class TabDlg

    <VB6Object("TabDlg.TabOrientationConstants")>
    Public Enum TabOrientationConstants
        ssTabOrientationTop = 0
        ssTabOrientationBottom = 1
        ssTabOrientationLeft = 2
        ssTabOrientationRight = 3
    End Enum

    ''' <summary>
    ''' ssStyleTabbedDialog is 0, so a new tab control starts with tabs of equal width.
    ''' </summary>
    <VB6Object("TabDlg.StyleConstants")>
    Public Enum StyleConstants
        ssStyleTabbedDialog = 0
        ssStylePropertyPage = 1
    End Enum

End Class
