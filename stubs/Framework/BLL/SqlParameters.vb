' Part of the business library stand-in: the parameters of the layers' SQL, given as name, value pairs.
Imports System.Data.Common
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Friend Module SqlParameters
        Friend Function P(ByVal ds As TORTERIODataSource, ByVal ParamArray nameValues() As Object) As DbParameter()
            Dim list As New List(Of DbParameter)
            For i As Integer = 0 To nameValues.Length - 1 Step 2
                list.Add(ds.GetNewParameter(CStr(nameValues(i)), nameValues(i + 1)))
            Next
            Return list.ToArray()
        End Function
    End Module
End Namespace
