''' <summary>
''' The constant sets of the web browser control (VB6WebBrowser). The values are those of the
''' browser's command interface, so they are passed on unchanged.
''' </summary>
Public Class SHDocVw

    <VB6Object("SHDocVw.OLECMDID")>
    Public Enum OLECMDID
        OLECMDID_OPEN = 1
        OLECMDID_NEW = 2
        OLECMDID_SAVE = 3
        OLECMDID_SAVEAS = 4
        OLECMDID_SAVECOPYAS = 5
        OLECMDID_PRINT = 6
        OLECMDID_PRINTPREVIEW = 7
        OLECMDID_PAGESETUP = 8
        OLECMDID_SPELL = 9
        OLECMDID_PROPERTIES = 10
        OLECMDID_CUT = 11
        OLECMDID_COPY = 12
        OLECMDID_PASTE = 13
        OLECMDID_PASTESPECIAL = 14
        OLECMDID_UNDO = 15
        OLECMDID_REDO = 16
        OLECMDID_SELECTALL = 17
        OLECMDID_CLEARSELECTION = 18
        OLECMDID_ZOOM = 19
        OLECMDID_GETZOOMRANGE = 20
        OLECMDID_UPDATECOMMANDS = 21
        OLECMDID_REFRESH = 22
        OLECMDID_STOP = 23
        OLECMDID_FIND = 32
        OLECMDID_DELETE = 33
    End Enum

    ''' <summary>
    ''' Bit flags returned by QueryStatusWB.
    ''' </summary>
    <VB6Object("SHDocVw.OLECMDF")>
    Public Enum OLECMDF
        OLECMDF_SUPPORTED = 1
        OLECMDF_ENABLED = 2
        OLECMDF_LATCHED = 4
        OLECMDF_NINCHED = 8
    End Enum

    <VB6Object("SHDocVw.OLECMDEXECOPT")>
    Public Enum OLECMDEXECOPT
        OLECMDEXECOPT_DODEFAULT = 0
        OLECMDEXECOPT_PROMPTUSER = 1
        OLECMDEXECOPT_DONTPROMPTUSER = 2
        OLECMDEXECOPT_SHOWHELP = 3
    End Enum

    ''' <summary>
    ''' Same numbers as System.Windows.Forms.WebBrowserReadyState, which ReadyState casts from.
    ''' </summary>
    <VB6Object("SHDocVw.tagREADYSTATE")>
    Public Enum tagREADYSTATE
        READYSTATE_UNINITIALIZED = 0
        READYSTATE_LOADING = 1
        READYSTATE_LOADED = 2
        READYSTATE_INTERACTIVE = 3
        READYSTATE_COMPLETE = 4
    End Enum

End Class
