' Caches column objects by view and field name between repaints: beforePaint empties the cache,
' and GetColumn returns a matching cached column or builds, stores and returns a new one.
Imports TORTERIO.XMLStructure

Module FMitarbeiter
    Private _lstColumns As New List(Of TORTERIOColumn)
    Public Sub beforePaint(ByRef ds As TORTERIODataSource, ByRef dv As DataView)
        _lstColumns.Clear()
    End Sub

    Public Function GetColumn(ByVal datasource As TORTERIODataSource, ByVal theView As String, ByVal fieldname As String) As TORTERIOColumn
        Select Case fieldname
            Case Else
                For Each cd In _lstColumns
                    If cd.theView = theView AndAlso cd.fieldname = fieldname Then
                        Return cd
                    End If
                Next
                ' Runs only on a cache miss, once per view and field until the next beforePaint.
                FMitarbeiterView.updateChecklistInitialStatus(datasource)

                Dim mcol As New TORTERIOColumn(datasource, theView, fieldname)
                _lstColumns.Add(mcol)
                Return mcol

        End Select
    End Function

End Module
