''' <summary>
''' Declares a three-member enum, numbered from 1, and the MaccSettings structure that holds one of
''' its values.
''' </summary>
Public Enum enLogicaConteggio
    lcLordiBuoni = 1
    lcLordiScarto = 2
    lcBuoniScarto = 3
End Enum

Public Structure MaccSettings
    Dim ID As Integer
    Dim Nome As String
    Dim NomeValidato As String
    ''' <summary>
    ''' Left unset this field is 0, which matches no enum member.
    ''' </summary>
    Dim LogicaConteggio As enLogicaConteggio
End Structure
