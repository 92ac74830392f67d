Namespace Cylaza.Mediware.CAS.Core
    'Conditions of a Retrieve: each one compares a column with a value that goes to the SQL as a parameter
    Public Class Criteria
        Private lstFields As New List(Of String)
        Private lstValues As New List(Of Object)

        Public Sub Clear()
            lstFields.Clear()
            lstValues.Clear()
        End Sub

        Public Sub Add(ByVal sField As String, ByVal sOperator As String, ByVal oValue As Object, ByVal sJoin As String)
            lstFields.Add(IIf(lstFields.Count = 0, "", IIf(sJoin = "", " AND ", " " & sJoin & " ")) & sField & " " & sOperator & " @p" & lstFields.Count)
            lstValues.Add(oValue)
        End Sub

        Friend Function WhereClause() As String
            Return IIf(lstFields.Count = 0, "", " WHERE " & String.Join("", lstFields))
        End Function

        Friend Function Values() As Object()
            Return lstValues.ToArray
        End Function
    End Class
End Namespace
