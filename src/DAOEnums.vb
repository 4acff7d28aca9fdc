''' <summary>
''' Nests the DAO enumeration types with explicit integer values, each tagged with VB6Object naming
''' its DAO counterpart. Members of the types marked Flags can be combined with Or; the others name
''' single choices.
''' </summary>
Public Class DAOEnums
    <VB6Object("DAO.CommitTransOptionsEnum")> _
    Public Enum CommitTransOptionsEnum

        #Region "Default Constants"
        dbForceOSFlush = CInt(1)
        #End Region
    End Enum

    <VB6Object("DAO.CursorDriverEnum")> _
    Public Enum CursorDriverEnum

        #Region "Default Constants"
        ''' <summary>
        ''' dbUseDefaultCursor is the only negative value, -1; the rest run from 1 to 4.
        ''' </summary>
        dbUseDefaultCursor = CInt(-1)
        dbUseODBCCursor = CInt(1)
        dbUseServerCursor = CInt(2)
        dbUseClientBatchCursor = CInt(3)
        dbUseNoCursor = CInt(4)
        #End Region
    End Enum

    <VB6Object("DAO.DataTypeEnum")> _
    Public Enum DataTypeEnum

        #Region "Default Constants"
        ''' <summary>
        ''' Values run from 1 to 12 and then from 15 to 23; 13 and 14 have no member here.
        ''' </summary>
        dbBoolean = CInt(1)
        dbByte = CInt(2)
        dbInteger = CInt(3)
        dbLong = CInt(4)
        dbCurrency = CInt(5)
        dbSingle = CInt(6)
        dbDouble = CInt(7)
        dbDate = CInt(8)
        dbBinary = CInt(9)
        dbText = CInt(10)
        dbLongBinary = CInt(11)
        dbMemo = CInt(12)
        dbGUID = CInt(15)
        dbBigInt = CInt(16)
        dbVarBinary = CInt(17)
        dbChar = CInt(18)
        dbNumeric = CInt(19)
        dbDecimal = CInt(20)
        dbFloat = CInt(21)
        dbTime = CInt(22)
        dbTimeStamp = CInt(23)
        #End Region
    End Enum

    <VB6Object("DAO.DriverPromptEnum")> _
    Public Enum DriverPromptEnum

        #Region "Default Constants"
        dbDriverComplete = CInt(0)
        dbDriverNoPrompt = CInt(1)
        dbDriverPrompt = CInt(2)
        dbDriverCompleteRequired = CInt(3)
        #End Region
    End Enum

    <VB6Object("DAO.EditModeEnum")> _
    Public Enum EditModeEnum

        #Region "Default Constants"
        dbEditNone = CInt(0)
        dbEditInProgress = CInt(1)
        dbEditAdd = CInt(2)
        #End Region
    End Enum

    ''' <summary>
    ''' Flags: dbAutoIncrField Or dbUpdatableField gives 16 + 32 = 48.
    ''' </summary>
    <Flags()> _
    <VB6Object("DAO.FieldAttributeEnum")> _
    Public Enum FieldAttributeEnum

        #Region "Default Constants"
        ''' <summary>
        ''' dbFixedField and dbDescending share 1, so the value 1 converts back to only one name and
        ''' the two cannot be told apart by value.
        ''' </summary>
        dbFixedField = CInt(1)
        dbDescending = CInt(1)
        dbVariableField = CInt(2)
        dbAutoIncrField = CInt(16)
        dbUpdatableField = CInt(32)
        dbSystemField = CInt(8192)
        dbHyperlinkField = CInt(32768)
        #End Region
    End Enum

    <VB6Object("DAO.IdleEnum")> _
    Public Enum IdleEnum

        #Region "Default Constants"
        ''' <summary>
        ''' Not marked Flags, although its values, 1 and 8, are distinct bits.
        ''' </summary>
        dbFreeLocks = CInt(1)
        dbRefreshCache = CInt(8)
        #End Region
    End Enum

    <VB6Object("DAO.LockTypeEnum")> _
    Public Enum LockTypeEnum

        #Region "Default Constants"
        ''' <summary>
        ''' The values skip 4: dbOptimisticBatch is 5.
        ''' </summary>
        dbOptimisticValue = CInt(1)
        dbPessimistic = CInt(2)
        dbOptimistic = CInt(3)
        dbOptimisticBatch = CInt(5)
        #End Region
    End Enum

    <VB6Object("DAO.RecordStatusEnum")> _
    Public Enum RecordStatusEnum

        #Region "Default Constants"
        ''' <summary>
        ''' dbRecordDeleted (3) and dbRecordDBDeleted (4) are separate states.
        ''' </summary>
        dbRecordUnmodified = CInt(0)
        dbRecordModified = CInt(1)
        dbRecordNew = CInt(2)
        dbRecordDeleted = CInt(3)
        dbRecordDBDeleted = CInt(4)
        #End Region
    End Enum

    <Flags()> _
    <VB6Object("DAO.RecordsetOptionEnum")> _
    Public Enum RecordsetOptionEnum

        #Region "Default Constants"
        ''' <summary>
        ''' Each member is its own bit, 1 through 2048, so options combine without overlap:
        ''' dbReadOnly Or dbFailOnError is 4 + 128 = 132.
        ''' </summary>
        dbDenyWrite = CInt(1)
        dbDenyRead = CInt(2)
        dbReadOnly = CInt(4)
        dbAppendOnly = CInt(8)
        dbInconsistent = CInt(16)
        dbConsistent = CInt(32)
        dbSQLPassThrough = CInt(64)
        dbFailOnError = CInt(128)
        dbForwardOnly = CInt(256)
        dbSeeChanges = CInt(512)
        dbRunAsync = CInt(1024)
        dbExecDirect = CInt(2048)
        #End Region
    End Enum

    <Flags()> _
    <VB6Object("DAO.RecordsetTypeEnum")> _
    Public Enum RecordsetTypeEnum

        #Region "Default Constants"
        ''' <summary>
        ''' Distinct bits 1 to 16 under Flags, so dbOpenDynaset Or dbOpenSnapshot is 6; nothing here
        ''' restricts which combinations are meaningful.
        ''' </summary>
        dbOpenTable = CInt(1)
        dbOpenDynaset = CInt(2)
        dbOpenSnapshot = CInt(4)
        dbOpenForwardOnly = CInt(8)
        dbOpenDynamic = CInt(16)
        #End Region
    End Enum

    <VB6Object("DAO.WorkspaceTypeEnum")> _
    Public Enum WorkspaceTypeEnum

        #Region "Default Constants"
        dbUseODBC = CInt(1)
        dbUseJet = CInt(2)
        #End Region
    End Enum
End Class
