Imports System.Data.Odbc

''' <summary>
''' Shares one ODBC connection and the language ID across the licence library. ID_Language is 0
''' until LeggiIDLingua or cLicenza.LanguageID sets it.
''' </summary>
Module commonFunc

    Public odbcConn As OdbcConnection
    Public ID_Language As Integer = 0

    ''' <summary>
    ''' Opens the connection when it is not open yet. A failed open throws to the caller.
    ''' </summary>
    Public Sub OpenConn(ByVal connectionString As String)
        If IsNothing(odbcConn) Then
            odbcConn = New OdbcConnection(connectionString)
        End If
        If odbcConn.State <> ConnectionState.Open Then
            odbcConn.ConnectionString = connectionString
            odbcConn.Open()
        End If
    End Sub

    Public Sub CloseConn()
        If Not IsNothing(odbcConn) Then
            odbcConn.Close()
        End If
    End Sub

    ''' <summary>
    ''' COUNT DISTINCT skips NULLs. A failed query also returns 0, the same as an empty table.
    ''' </summary>
    Public Function CountDistinct(ByVal tabName As String, ByVal countField As String, Optional ByVal attivoField As String = "") As Integer
        Dim sqlText As String

        sqlText = "select count (distinct " & countField & ") as NUM from " & tabName
        If attivoField <> "" Then sqlText = sqlText & " where " & attivoField & " =1"
        Try
            Using command As New OdbcCommand(sqlText, odbcConn)
                Return CInt(command.ExecuteScalar())
            End Using
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Reads the language from &lt;schema&gt;.tRunTime.LID, the column the wizard writes. A missing
    ''' or non-positive value gives language 1.
    ''' </summary>
    Public Sub LeggiIDLingua(ByVal schemaName As String)
        Using command As New OdbcCommand("select LID from " & schemaName & ".tRunTime", odbcConn)
            Dim lid As Object = command.ExecuteScalar()
            If IsNumeric(lid) AndAlso CInt(lid) > 0 Then
                ID_Language = CInt(lid)
            Else
                ID_Language = 1
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Returns the captions of objName in the current language, or Nothing when the query fails;
    ''' the failed connection is then closed, so the next OpenConn opens it again.
    ''' </summary>
    Public Function ReadCaptions(ByVal objName As String) As DataTable
        Dim sqlAdap As New OdbcDataAdapter
        Dim ds As New DataSet
        Dim sqlText As String

        sqlText = "select NomeColonna,Language_" & Trim(ID_Language.ToString) & " as Caption from tWizardStrings where NomeOggetto = ?"
        Try
            Using command As New OdbcCommand(sqlText, odbcConn)
                command.Parameters.AddWithValue("@NomeOggetto", If(objName, ""))
                sqlAdap.SelectCommand = command
                sqlAdap.Fill(ds)
                sqlAdap.Dispose()
            End Using
            Return ds.Tables(0)
        Catch ex As Exception
            CloseConn()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the first caption found for objName, or "" when there is none.
    ''' </summary>
    Public Function GetCaption(ByVal objName As String) As String
        Dim tmpTable As DataTable = ReadCaptions(objName)
        If Not IsNothing(tmpTable) AndAlso tmpTable.Rows.Count > 0 Then
            Return CType(tmpTable.Rows(0)("Caption"), String)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Gives every control of the form, panels' controls included, the caption stored under its
    ''' name, and returns the form's own caption. Throws when the captions cannot be read.
    ''' </summary>
    Public Function SetCaptions(ByVal currUC As System.Windows.Forms.Control) As String
        Dim tmpTable As DataTable

        For Each cntrl As System.Windows.Forms.Control In currUC.Controls
            tmpTable = ReadCaptions(cntrl.Name)
            If tmpTable.Rows.Count > 0 Then
                cntrl.Text = CType(tmpTable.Rows(0)("Caption"), String)
            End If
            If cntrl.HasChildren Then SetCaptions(cntrl)
        Next

        tmpTable = ReadCaptions(currUC.Name)
        If tmpTable.Rows.Count > 0 Then
            Return CType(tmpTable.Rows(0)("Caption"), String)
        Else
            Return Nothing
        End If
    End Function

End Module
