Imports System.ComponentModel

''' <summary>
''' The cell of the combo columns (CreateMoviconTagCombo, CreateDgCombo, CreateComboStatico) on
''' Mono, whose DataGridViewComboBoxCell maps neither way between ValueMember and DisplayMember as
''' .NET's does: the cell shows the DisplayMember text of the item that holds the stored value, its
''' editing combo starts on that item, and a chosen text is stored as its item's ValueMember. The
''' items are the rows of the column's DataTable.
''' </summary>
Public Class LookupComboBoxCell
    Inherits DataGridViewComboBoxCell

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        Dim item As DataRow = FindItem(ValueMember, value)
        If item Is Nothing Then Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
        Return Convert.ToString(item(DisplayMember))
    End Function

    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object
        Dim item As DataRow = FindItem(DisplayMember, formattedValue)
        If item Is Nothing Then Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
        Return item(ValueMember)
    End Function

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim combo As ComboBox = DataGridView.EditingControl
        combo.SelectedIndex = combo.FindStringExact(Convert.ToString(initialFormattedValue))
    End Sub

    ''' <summary>The item whose member holds value, compared as text (DBNull as ""); Nothing when none does.</summary>
    Private Function FindItem(ByVal member As String, ByVal value As Object) As DataRow
        Dim items As DataTable = TryCast(DataSource, DataTable)
        If items Is Nothing Then Return Nothing
        Return items.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToString(r(member)) = Convert.ToString(value))
    End Function

End Class
