' Stand-in for the host's TORTERIO.BLL.FMCommon: grid column helpers, 'yyyyMMdd' dates, module captions
' (t_modul_texte), the history table (t_history) and small table helpers.
Imports System.Globalization
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class FMCommon

        Public Shared Sub AddTextboxColumnToDG(ByVal dg As DataGridView, ByVal name As String, ByVal headerText As String, ByVal dataPropertyName As String,
                                               ByVal maxLength As Integer, ByVal width As Integer,
                                               Optional ByVal autoSize As DataGridViewAutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
                                               Optional ByVal [readOnly] As Boolean = False, Optional ByVal visible As Boolean = True,
                                               Optional ByVal format As String = "",
                                               Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft,
                                               Optional ByVal style As DataGridViewCellStyle = Nothing)
            Dim col As New DataGridViewTextBoxColumn()
            If style IsNot Nothing Then col.DefaultCellStyle = style
            col.MaxInputLength = If(maxLength > 0, maxLength, 32767)
            col.Width = width
            col.Name = name
            col.HeaderText = headerText
            col.DataPropertyName = dataPropertyName
            col.AutoSizeMode = CType(autoSize, DataGridViewAutoSizeColumnMode)
            col.ReadOnly = [readOnly]
            col.Visible = visible
            If Not String.IsNullOrEmpty(format) Then col.DefaultCellStyle.Format = format
            col.DefaultCellStyle.Alignment = alignment
            dg.Columns.Add(col)
        End Sub

        Public Shared Sub AddCheckboxColumnToDG(ByVal dg As DataGridView, ByVal name As String, ByVal headerText As String, ByVal dataPropertyName As String,
                                                ByVal width As Integer,
                                                Optional ByVal autoSize As DataGridViewAutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
                                                Optional ByVal [readOnly] As Boolean = False, Optional ByVal visible As Boolean = True,
                                                Optional ByVal threeState As Boolean = False)
            Dim col As New DataGridViewCheckBoxColumn()
            col.CellTemplate = New ValueCheckBoxCell()
            col.ThreeState = threeState
            col.Width = width
            col.Name = name
            col.HeaderText = headerText
            col.DataPropertyName = dataPropertyName
            col.AutoSizeMode = CType(autoSize, DataGridViewAutoSizeColumnMode)
            col.ReadOnly = [readOnly]
            col.Visible = visible
            dg.Columns.Add(col)
        End Sub

        Public Shared Sub AddImageColumnToDG(ByVal dg As DataGridView, ByVal name As String, ByVal image As Image, ByVal width As Integer,
                                             Optional ByVal toolTipText As String = Nothing)
            Dim col As New DataGridViewImageColumn()
            col.Name = name
            col.HeaderText = ""
            col.Image = image
            col.Width = width
            col.ReadOnly = True
            If toolTipText IsNot Nothing Then col.ToolTipText = toolTipText
            dg.Columns.Add(col)
        End Sub

        ''' <summary>
        ''' Check box cell that shows and toggles numbers (0 / not 0) and "True"/"False" texts as checked or not,
        ''' as .NET's cell does; Mono's cell reads only Boolean values (others show unticked and always tick).
        ''' </summary>
        Friend Class ValueCheckBoxCell
            Inherits DataGridViewCheckBoxCell

            Private Shared Function IsChecked(ByVal value As Object) As Boolean
                If value Is Nothing OrElse IsDBNull(value) Then Return False
                If TypeOf value Is CheckState Then Return CType(value, CheckState) = CheckState.Checked
                Dim text As String = Convert.ToString(value, CultureInfo.InvariantCulture)
                Dim flag As Boolean
                If Boolean.TryParse(text, flag) Then Return flag
                Dim number As Decimal
                Return Decimal.TryParse(text, NumberStyles.Any, CultureInfo.InvariantCulture, number) AndAlso number <> 0
            End Function

            Private Function CurrentChecked(ByVal value As Object) As Boolean
                Return IsChecked(If(EditingCellValueChanged, EditingCellFormattedValue, value))
            End Function

            Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle,
                                                           ByVal valueTypeConverter As System.ComponentModel.TypeConverter,
                                                           ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter,
                                                           ByVal context As DataGridViewDataErrorContexts) As Object
                If ThreeState Then Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
                Return IsChecked(value)
            End Function

            Protected Overrides Sub OnContentClick(ByVal e As DataGridViewCellEventArgs)
                If Not [ReadOnly] AndAlso Not ThreeState Then
                    ' Mono toggles from this state when it is marked as changed.
                    EditingCellFormattedValue = CurrentChecked(Value)
                    EditingCellValueChanged = True
                End If
                MyBase.OnContentClick(e)
            End Sub

            Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer,
                                          ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object,
                                          ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle,
                                          ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
                If ThreeState OrElse (paintParts And DataGridViewPaintParts.ContentForeground) = 0 Then
                    MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                    Return
                End If
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle,
                             paintParts And Not DataGridViewPaintParts.ContentForeground)
                Dim at As New Point(cellBounds.X + (cellBounds.Width - 13) \ 2, cellBounds.Y + (cellBounds.Height - 13) \ 2)
                CheckBoxRenderer.DrawCheckBox(graphics, at, If(CurrentChecked(value), VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
            End Sub
        End Class

        ''' <summary>Adds the clickable edit column "colEdit".</summary>
        Public Shared Sub AddEditColumnToDG(ByVal dg As DataGridView)
            Dim col As New DataGridViewButtonColumn()
            col.Name = "colEdit"
            col.HeaderText = ""
            col.Text = "..."
            col.UseColumnTextForButtonValue = True
            col.Width = 30
            col.ToolTipText = "Bearbeiten"
            dg.Columns.Add(col)
        End Sub

        ''' <summary>Puts a first row (value -1, the given text) in a combo box's table.</summary>
        Public Shared Sub InsertLeerzeileToDatatable(ByVal dt As DataTable, ByVal valueColumn As String, ByVal textColumn As String, ByVal text As String)
            Dim row As DataRow = dt.NewRow()
            row(valueColumn) = -1
            row(textColumn) = text
            dt.Rows.InsertAt(row, 0)
        End Sub

        ''' <summary>'yyyyMMdd' (a longer value is cut to its first 8 digits) to a date.</summary>
        Public Shared Function FromX8Date(ByVal value As Object) As Date
            Return Date.ParseExact(Convert.ToString(value).Trim().Substring(0, 8), "yyyyMMdd", CultureInfo.InvariantCulture)
        End Function

        Public Shared Function ToX8Date(ByVal value As Date) As String
            Return value.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The captions of a module (key -> text) from t_modul_texte.</summary>
        Public Shared Function GetIndividuelleModulText(ByVal ds As TORTERIODataSource, ByVal modul As String) As Dictionary(Of String, String)
            Dim dict As New Dictionary(Of String, String)
            Dim dt As DataTable = ds.RunQuery("select schluessel, text from t_modul_texte where modul = @modul",
                                              {ds.GetNewParameter("@modul", modul)})
            For Each r As DataRow In dt.Rows
                dict(CStr(r("schluessel"))) = r("text").ToString()
            Next
            Return dict
        End Function

        ''' <summary>Highest value of an id column (0 for an empty table).</summary>
        Public Shared Function GetMaxAutoIDFromTable(ByVal ds As TORTERIODataSource, ByVal tableName As String, ByVal columnName As String) As Integer
            Dim v As Object = ds.GetValue("select max(" & columnName.Trim() & ") from " & tableName.Trim())
            If v Is Nothing OrElse v Is DBNull.Value Then Return 0
            Return CInt(v)
        End Function

        Public Shared Sub InsertIntoHistory(ByVal ds As TORTERIODataSource, ByVal modul As String, ByVal bereich As String, ByVal titel As String,
                                            ByVal text As String, ByVal uid As Integer)
            ds.ExcecuteNonQuery("insert into t_history (modul, bereich, titel, text, cruid, crdat) values (@modul, @bereich, @titel, @text, @uid, localtimestamp)",
                                {ds.GetNewParameter("@modul", modul), ds.GetNewParameter("@bereich", bereich), ds.GetNewParameter("@titel", titel),
                                 ds.GetNewParameter("@text", text), ds.GetNewParameter("@uid", uid)})
        End Sub
    End Class
End Namespace
