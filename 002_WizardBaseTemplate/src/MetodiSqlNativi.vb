Imports System.Runtime.InteropServices
Imports System.Text

Namespace MetodiSqlNativi

    ''' <summary>
    ''' The ODBC driver-manager calls behind the data source dialog of ucStep2.VisualizzaDialog.
    ''' odbc32.dll is the driver manager; Mono maps that name to unixODBC.
    ''' </summary>
    Friend NotInheritable Class NativeMethods

        ''' <summary>
        ''' ODBC return codes. SQL_SUCCEEDED accepts SQL_SUCCESS and SQL_SUCCESS_WITH_INFO, so a
        ''' call that succeeds with a warning still counts as success. SQL_NO_DATA is what
        ''' SQLDriverConnect returns when the user cancels the dialog.
        ''' </summary>
        Public Const SQL_SUCCESS As Short = 0
        Public Const SQL_SUCCESS_WITH_INFO As Short = 1
        Public Const SQL_NO_DATA As Short = 100
        ''' <summary>
        ''' Completion value for SQLDriverConnect that has the driver manager show its prompt
        ''' dialog.
        ''' </summary>
        Public Const SQL_DRIVER_PROMPT As UShort = 2

        Public Shared Function SQL_SUCCEEDED(ByVal rc As Short) As Boolean
            Return rc = SQL_SUCCESS OrElse rc = SQL_SUCCESS_WITH_INFO
        End Function

        ''' <summary>
        ''' Handles are allocated in order: first the environment, then a connection on it.
        ''' </summary>
        <DllImport("odbc32.dll")>
        Public Shared Function SQLAllocEnv(ByRef env As IntPtr) As Short
        End Function

        <DllImport("odbc32.dll")>
        Public Shared Function SQLAllocConnect(ByVal env As IntPtr, ByRef dbc As IntPtr) As Short
        End Function

        ''' <summary>
        ''' Wide entry point, so the lengths count characters. outMax is the capacity of
        ''' outConnection, which receives the completed connection string, and outLength is the
        ''' length actually written.
        ''' </summary>
        <DllImport("odbc32.dll", EntryPoint:="SQLDriverConnectW", CharSet:=CharSet.Unicode)>
        Public Shared Function SQLDriverConnect(ByVal dbc As IntPtr, ByVal hwnd As IntPtr, ByVal inConnection As String, ByVal inLength As Short, ByVal outConnection As StringBuilder, ByVal outMax As Short, ByRef outLength As Short, ByVal completion As UShort) As Short
        End Function

        ''' <summary>
        ''' Release runs in the reverse order of allocation: disconnect, free the connection, then
        ''' free the environment.
        ''' </summary>
        <DllImport("odbc32.dll")>
        Public Shared Function SQLDisconnect(ByVal dbc As IntPtr) As Short
        End Function

        <DllImport("odbc32.dll")>
        Public Shared Function SQLFreeConnect(ByVal dbc As IntPtr) As Short
        End Function

        <DllImport("odbc32.dll")>
        Public Shared Function SQLFreeEnv(ByVal env As IntPtr) As Short
        End Function

    End Class

End Namespace
