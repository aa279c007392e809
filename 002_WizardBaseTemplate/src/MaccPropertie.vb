''' <summary>
''' One machine's screen data: oeeName is the OEE_&lt;NomeValidato&gt; name that the machine's
''' variables, datalogger and screen file use, and substitutionList holds the @marker@
''' replacements that CreaSinottico applies to the screen template, in list order.
''' </summary>
Public Class MaccPropertie
    Public oeeName As String
    Public substitutionList As New List(Of SubstitutionItem)

    Public Sub New(ByVal nomeValidato As String)
        oeeName = "OEE_" & nomeValidato
    End Sub
End Class

''' <summary>
''' A marker of a screen template, e.g. "@MachineName@", and the variable that replaces it.
''' </summary>
Public Class SubstitutionItem
    Public marker As String
    Public varname As String

    Public Sub New(ByVal marker As String, ByVal varname As String)
        Me.marker = marker
        Me.varname = varname
    End Sub
End Class
