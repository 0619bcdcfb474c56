Imports System.Reflection
Imports System.Runtime.ExceptionServices

''' <summary>
''' Starts the plug-in through the host stand-in on a freshly loaded sample database, and answers the
''' modal message boxes and dialogs that a job opens.
''' </summary>
Public Module TestHost
    Private ReadOnly s_Root As String = FindRoot()

    Private Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.File.Exists(IO.Path.Combine(dir, "scripts", "db-up.sh"))
            dir = IO.Path.GetDirectoryName(dir.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return dir
    End Function

    ''' <summary>Drops and reloads the sample database.</summary>
    Public Sub ResetDatabase()
        Dim psi As New ProcessStartInfo("bash", "scripts/db-up.sh --reset") With {.WorkingDirectory = s_Root, .UseShellExecute = False}
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("db-up.sh --reset failed")
        End Using
        Npgsql.NpgsqlConnection.ClearAllPools()
    End Sub

    ''' <summary>Resets the database and starts the host with the plug-in; returns the shown container form.</summary>
    Public Function StartHost() As Host.HostForm
        ResetDatabase()
        TORTERIO.LogHandler.ShowMessages = False
        Dim form As Host.HostForm = Host.Program.Start()
        form.Show()
        Pump()
        Return form
    End Function

    Public Function Plugin(ByVal form As Host.HostForm) As GarlaRen.UwmMain
        Return CType(form.Tabs.TabPages(0).Controls(0), GarlaRen.UwmMain)
    End Function

    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    Public Function Query(ByVal sql As String) As DataTable
        Return TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource("DRARALIO_SqlServer").RunQuery(sql)
    End Function

    ''' <summary>The nesting depth of Driving: only the innermost call answers.</summary>
    Private s_Depth As Integer

    ''' <summary>
    ''' Runs open, which shows a modal dialog of type T: the first new visible form of that type is handed to work
    ''' (outside the timer tick, so that the message boxes it opens are still answered) and closed after it; every
    ''' other new modal form is a message box, closed with the next of the given answers (then OK). Returns the
    ''' message texts; an exception in work is thrown again once open has returned.
    ''' </summary>
    Public Function Driving(Of T As Form)(ByVal open As Action, ByVal work As Action(Of T), ParamArray answers As DialogResult()) As List(Of String)
        Dim texts As New List(Of String)
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim index As Integer = 0
        Dim failure As ExceptionDispatchInfo = Nothing
        s_Depth += 1
        Dim level As Integer = s_Depth
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                If level <> s_Depth Then Return
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If known.Contains(f) OrElse Not f.Visible Then Continue For
                    If work IsNot Nothing AndAlso TypeOf f Is T Then
                        known.Add(f)
                        Dim w As Action(Of T) = work
                        work = Nothing
                        f.BeginInvoke(Sub()
                                          Try
                                              w(DirectCast(f, T))
                                          Catch ex As Exception
                                              failure = ExceptionDispatchInfo.Capture(ex)
                                          Finally
                                              If f.Visible Then f.Close()
                                          End Try
                                      End Sub)
                    ElseIf f.Modal Then
                        known.Add(f)
                        texts.Add(MessageText(f))
                        f.DialogResult = If(index < answers.Length, answers(index), DialogResult.OK)
                        index += 1
                    End If
                Next
            End Sub
        timer.Start()
        Try
            open()
            Pump()
        Finally
            timer.Stop()
            timer.Dispose()
            s_Depth -= 1
        End Try
        failure?.Throw()
        Return texts
    End Function

    ''' <summary>
    ''' Runs an action that opens modal message boxes or dialogs, closing each with the next of the given
    ''' results; returns the texts of the message boxes it closed.
    ''' </summary>
    Public Function Answering(ByVal action As Action, ParamArray results As DialogResult()) As List(Of String)
        Return Driving(Of Form)(action, Nothing, results)
    End Function

    Private Function MessageText(ByVal f As Form) As String
        Dim field As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If field IsNot Nothing Then Return CStr(field.GetValue(f))
        Return f.Text
    End Function
End Module

''' <summary>Clicks on grid cells as a user would (the grid raises its CellClick and CellContentClick events).</summary>
Public Module GridClicks
    Public Sub ClickCell(ByVal grid As DataGridView, ByVal rowIndex As Integer, ByVal columnName As String)
        Dim e As New DataGridViewCellEventArgs(grid.Columns(columnName).Index, rowIndex)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(DataGridView).GetMethod("OnCellClick", flags).Invoke(grid, New Object() {e})
        GetType(DataGridView).GetMethod("OnCellContentClick", flags).Invoke(grid, New Object() {e})
        TestHost.Pump()
    End Sub

    Public Function RowIndex(ByVal grid As DataGridView, ByVal columnName As String, ByVal value As String) As Integer
        For Each r As DataGridViewRow In grid.Rows
            If Convert.ToString(r.Cells(columnName).Value) = value Then Return r.Index
        Next
        Throw New ArgumentException("no row with " & columnName & " = " & value)
    End Function
End Module
