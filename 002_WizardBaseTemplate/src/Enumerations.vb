''' <summary>
''' Shared constants and enumerations for the wizard. They cover a message box title, variable type
''' codes with explicit values 0 to 11, and SQL Server edition choices. They also hold the
''' navigation button identifiers that step controls pass to the host's enable delegate, and the
''' System or User tag that OdbcDsnList stores for each data source.
''' </summary>
Public Module Enumerations
    Public Const c_msgBoxTitle As String = "Wizard OEE"

    Public Enum eVariableType
        enum_VAR_TYPE_BIT = 0
        enum_VAR_TYPE_SIGNBYTE = 1
        enum_VAR_TYPE_BYTE = 2
        enum_VAR_TYPE_SIGNWORD = 3
        enum_VAR_TYPE_WORD = 4
        enum_VAR_TYPE_SIGNDWORD = 5
        enum_VAR_TYPE_DWORD = 6
        enum_VAR_TYPE_FLOAT = 7
        enum_VAR_TYPE_DOUBLE = 8
        enum_VAR_TYPE_STRING = 9
        enum_VAR_TYPE_ARRAY = 10
        enum_VAR_TYPE_STRUCT = 11
    End Enum

    Public Enum SqlServerTypeEnum
        SQLServer2008
        SQLServer2012
        SQLServerExp2008
        SQLServerExp2012
    End Enum

    Public Enum NavigationButtons
        NextButton
        PreviousButton
        CancelButton
        FinishButton
    End Enum

    Public Enum DataSourceType
        System
        User
    End Enum


End Module
