''' <summary>
''' The constant sets of the remote data control (VB6RemoteData). LockTypeConstants and
''' CursorDriverConstants share their numbers with the RDO enums of the same names, so values are
''' cast between the two.
''' </summary>
Public Class MSRDC

    <VB6Object("MSRDC.BOFActionConstants")>
    Public Enum BOFActionConstants
        rdMoveFirst = 0
        rdBOF = 1
    End Enum

    <VB6Object("MSRDC.EOFActionConstants")>
    Public Enum EOFActionConstants
        rdMoveLast = 0
        rdEOF = 1
        rdAddNew = 2
    End Enum

    <VB6Object("MSRDC.CursorDriverConstants")>
    Public Enum CursorDriverConstants
        rdUseIfNeeded = 0
        rdUseOdbc = 1
        rdUseServer = 2
        rdUseClientBatch = 3
        rdUseNone = 4
    End Enum

    <VB6Object("MSRDC.LockTypeConstants")>
    Public Enum LockTypeConstants
        rdConcurReadOnly = 1
        rdConcurLock = 2
        rdConcurRowver = 3
        rdConcurValues = 4
        rdConcurBatch = 5
    End Enum

    <VB6Object("MSRDC.ResultsetTypeConstants")>
    Public Enum ResultsetTypeConstants
        rdOpenForwardOnly = 0
        rdOpenKeyset = 1
        rdOpenDynamic = 2
        rdOpenStatic = 3
    End Enum

    <VB6Object("MSRDC.PromptConstants")>
    Public Enum PromptConstants
        rdDriverPrompt = 0
        rdDriverNoPrompt = 1
        rdDriverComplete = 2
        rdDriverCompleteRequired = 3
    End Enum

    <VB6Object("MSRDC.AppearanceConstants")>
    Public Enum AppearanceConstants
        rdFlat = 0
        rd3DBevel = 1
    End Enum

End Class
