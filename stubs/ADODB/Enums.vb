' Stand-in for ADODB (msado15.dll): the enums the program names, with ADO's numeric values
' (callers also pass the bare numbers).
Namespace ADODB

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
        adUseClientBatch = 3
    End Enum

    Public Enum CommandTypeEnum
        adCmdUnspecified = -1
        adCmdText = 1
        adCmdTable = 2
    End Enum

    Public Enum AffectEnum
        adAffectCurrent = 1
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adUnsignedTinyInt = 17
        adVarChar = 200
        adVarWChar = 202
        adLongVarWChar = 203
        adLongVarBinary = 205
    End Enum

    Public Enum SearchDirectionEnum
        adSearchBackward = -1
        adSearchForward = 1
    End Enum

    Public Enum SchemaEnum
        adSchemaTables = 20
    End Enum

    ' Named only by Imports lines.
    Public Enum ConnectModeEnum
        adModeUnknown = 0
    End Enum

    Public Enum ExecuteOptionEnum
        adOptionUnspecified = -1
    End Enum

    Public Enum ConnectionStateEnum
        adStateClosed = 0
    End Enum

    Public Enum BlobTypeEnum
        adBlobUnknown = 0
    End Enum

    Public Enum DataOperationEnum
        adOperationUnknown = 0
    End Enum

End Namespace
