' Stand-in for the host's person selector TORTERIO.BLL.Persons.PersonSelector: a plain WinForms dialog that lists
' the persons of t_fms_person to tick, and hands back their PNRs ("pnr;pnr;") and names.
Imports System.Windows.Forms
Imports TORTERIO.RKVView
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL.Persons
    Public Class PersonSelector

        Public Enum FormContent
            NoDefinedLayer
            OrgPersons
            AllPerson
        End Enum

        Public Enum FormInitialState
            IPA
            TreeView
            AllPerson
        End Enum

        Public Enum ExternalActions
            None
            ShowMeOnly
            ShowInactivePersons
        End Enum

        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_MaxNames As Integer
        Private ReadOnly m_Actions As ExternalActions
        Private m_PNRs As New List(Of String)
        Private m_Persons As DataTable

        ''' <summary>Persons already chosen in pnrs; at most maxNames can be ticked (0: any number).</summary>
        Public Sub New(ByVal pnrs As String, ByVal maxNames As Integer, ByVal ds As TORTERIODataSource, ByVal content As FormContent,
                       ByVal initialState As FormInitialState, ByVal actions As ExternalActions, ByVal owner As Object)
            m_ds = ds
            m_MaxNames = maxNames
            m_Actions = actions
            Me.PNRs = pnrs
        End Sub

        ''' <summary>The chosen PNRs, each followed by ";".</summary>
        Public Property PNRs As String
            Get
                Return String.Concat(m_PNRs.Select(Function(p) p & ";"))
            End Get
            Set(ByVal value As String)
                m_PNRs = If(value, "").Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) p.Trim()).Distinct().ToList()
            End Set
        End Property

        ''' <summary>The names of the chosen persons, joined with "; ".</summary>
        Public ReadOnly Property Names As String
            Get
                Return String.Join("; ", m_PNRs.Select(Function(p) PersonName(p)))
            End Get
        End Property

        Private Function PersonName(ByVal pnr As String) As String
            If m_Persons Is Nothing Then LoadPersons()
            Dim rows() As DataRow = m_Persons.Select("pnr = '" & pnr.Replace("'", "''") & "'")
            Return If(rows.Length > 0, rows(0)("ident").ToString().Trim(), pnr)
        End Function

        Private Sub LoadPersons()
            ' Persons who left (ausdat) or retired (pensdt) before today count as inactive.
            Dim today As String = Date.Today.ToString("yyyyMMdd")
            m_Persons = m_ds.RunQuery("select pnr, coalesce(ident, pnr) as ident, dstnrzk, " &
                                      "(coalesce(aktiv, 1) = 1 and coalesce(ausdat, '99999999') >= @heute and coalesce(pensdt, '99999999') >= @heute) as aktiv " &
                                      "from t_fms_person order by 2", {m_ds.GetNewParameter("@heute", today)})
        End Sub

        Public Function ShowSelector(ByVal owner As IWin32Window) As DialogResult
            If m_Persons Is Nothing Then LoadPersons()
            Using frm As New Form(), txtSuche As New TextBox(), lst As New CheckedListBox(), cmdOK As New Button(), cmdCancel As New Button(), cmdMe As New Button(), pnl As New FlowLayoutPanel()
                frm.Text = "Personenauswahl"
                frm.StartPosition = FormStartPosition.CenterParent
                frm.Size = New Drawing.Size(420, 480)
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                txtSuche.Dock = DockStyle.Top
                lst.Dock = DockStyle.Fill
                lst.CheckOnClick = True
                pnl.Dock = DockStyle.Bottom
                pnl.Height = 34
                pnl.FlowDirection = FlowDirection.RightToLeft
                cmdOK.Text = "OK"
                cmdCancel.Text = "Abbrechen"
                cmdMe.Text = "Nur ich"
                cmdMe.Visible = (m_Actions = ExternalActions.ShowMeOnly)
                frm.AcceptButton = cmdOK
                frm.CancelButton = cmdCancel
                pnl.Controls.AddRange(New Control() {cmdCancel, cmdOK, cmdMe})
                frm.Controls.AddRange(New Control() {lst, txtSuche, pnl})

                Dim chosen As New List(Of String)(m_PNRs)
                Dim shown As New List(Of DataRow)
                Dim filling As Boolean = False
                Dim fill As Action = Sub()
                                         filling = True
                                         lst.Items.Clear()
                                         shown.Clear()
                                         For Each r As DataRow In m_Persons.Rows
                                             Dim visible As Boolean = CBool(r("aktiv")) OrElse m_Actions = ExternalActions.ShowInactivePersons OrElse chosen.Contains(CStr(r("pnr")))
                                             If visible AndAlso (txtSuche.Text = "" OrElse (r("ident") & " " & r("pnr")).ToString().IndexOf(txtSuche.Text, StringComparison.OrdinalIgnoreCase) >= 0) Then
                                                 shown.Add(r)
                                                 lst.Items.Add(r("ident") & " (" & r("pnr") & ")", chosen.Contains(CStr(r("pnr"))))
                                             End If
                                         Next
                                         filling = False
                                     End Sub
                AddHandler txtSuche.TextChanged, Sub() fill()
                AddHandler lst.ItemCheck, Sub(s As Object, e As ItemCheckEventArgs)
                                              If filling Then Return
                                              Dim pnr As String = CStr(shown(e.Index)("pnr"))
                                              If e.NewValue = CheckState.Checked Then
                                                  If m_MaxNames > 0 AndAlso chosen.Count >= m_MaxNames Then
                                                      MessageBox.Show("Es können höchstens " & m_MaxNames & " Personen gewählt werden.", frm.Text)
                                                      e.NewValue = CheckState.Unchecked
                                                  ElseIf Not chosen.Contains(pnr) Then
                                                      chosen.Add(pnr)
                                                  End If
                                              Else
                                                  chosen.Remove(pnr)
                                              End If
                                          End Sub
                AddHandler cmdMe.Click, Sub()
                                            chosen.Clear()
                                            chosen.Add(DRARALIOSecurityProvider.CurrentUser.PNR)
                                            fill()
                                        End Sub
                AddHandler cmdOK.Click, Sub() frm.DialogResult = DialogResult.OK
                AddHandler cmdCancel.Click, Sub() frm.DialogResult = DialogResult.Cancel
                fill()

                Dim result As DialogResult = frm.ShowDialog(owner)
                If result = DialogResult.OK Then m_PNRs = chosen
                Return result
            End Using
        End Function
    End Class
End Namespace
