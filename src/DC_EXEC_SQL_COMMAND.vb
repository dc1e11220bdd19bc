Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DC_EXEC_SQL_COMMAND
    ''' <summary>
    ''' Connection string: the first command-line argument, or the whole text of Default_CS.txt
    ''' beside the executable when that argument is absent or empty.
    ''' </summary>
    Private pCS As String               'ConnectionString
    Private pSQLfile As String          'SQL file path
    ''' <summary>
    ''' True from the start of the worker until it completes or is disposed; FormClosing uses it to
    ''' decide whether closing needs confirmation.
    ''' </summary>
    Private pISrunning As Boolean
    ''' <summary>
    ''' The outcome written to Result.txt as "True" or "False"; it becomes True only after
    ''' ExecuteNonQuery returns without an exception.
    ''' </summary>
    Private pOK As Boolean              'Execution result
    ''' <summary>
    ''' Only "1" restores the window at start; any other value leaves the window state the form
    ''' already has.
    ''' </summary>
    Private pSHow As String             'Show User Interface

    Private pParams As New List(Of String)    'List to store parameters
    ''' <summary>
    ''' Closing while the worker runs asks for confirmation. No keeps the form open. Yes writes
    ''' False to Result.txt and ends the process at once, without waiting for the worker.
    ''' </summary>
    Private Sub DC_EXEC_SQL_COMMAND_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            If pISrunning Then
                If MsgBox("Do you want to cancel the operation ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    e.Cancel = True
                    Return
                Else
                    pOK = False
                    S_RESULT()
                    NotifyIcon.Dispose()
                    End
                End If
            End If
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub DC_EXEC_SQL_COMMAND_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'ALL BAKUP PARAMETERS: /PCS pSQLfile /PShow 0
            ' first param        : connectionstring
            ' second param       : SQL file
            ' third param        : pShow
            'next params         : query parameters(maximum 9)

            Dim i As Integer
            ' Arguments are placed by position through the counter i. For example, "cs file.sql 0
            ' A B" gives the connection string, the file, the show flag, and then A and B in
            ' pParams.
            For Each key In My.Application.CommandLineArgs
                If i = 0 Then pCS = key
                If i = 1 Then pSQLfile = key
                If i = 2 Then pSHow = key
                If i > 2 Then pParams.Add(key)
                i = i + 1
            Next

            ' The file's full text is used, so any trailing newline becomes part of the connection
            ' string.
            If pCS = "" Then
                If FileIO.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Default_CS.txt") Then
                    pCS = FileIO.FileSystem.ReadAllText(My.Application.Info.DirectoryPath & "\Default_CS.txt")
                End If
            End If

            ' Nothing runs without both a connection string and a SQL file path. Instead, the wait
            ' panel is hidden and the form is resized to show Label1 and the link.
            If ((pCS = "") Or (pSQLfile = "")) Then
                Panel_Wait.Visible = False
                Me.WindowState = FormWindowState.Normal
                Me.Width = 550
                Me.Height = 220
                Label1.Visible = True
                PictureBox_SS.Top = 110
                PictureBox_SS.Left = 444
                LinkLabel_SS.Top = 174
                LinkLabel_SS.Left = 345
                Return
            End If

            ' This is set before the worker starts so that a close during execution triggers the
            ' confirmation.
            pISrunning = True
            If pSHow = "1" Then Me.WindowState = FormWindowState.Normal
            BackgroundWorker.RunWorkerAsync()
            NotifyIcon.ShowBalloonTip(3000)
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BackgroundWorker_Disposed(sender As Object, e As EventArgs) Handles BackgroundWorker.Disposed
        Try
            pISrunning = False
            S_RESULT()
            Me.Close()
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It reads the SQL file, substitutes parameters, and runs the text
    ''' as one non-query with no timeout. It reports back only through pOK.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        'API Connection string
        Dim myConnection As New SqlConnection
        ' 2. define command:
        Dim myCommand As New SqlDataAdapter
        Try
            pOK = False
            myConnection.ConnectionString = pCS

            myCommand.SelectCommand = New SqlCommand
            ' The connection is opened before the file is read, so a bad connection string fails
            ' before the file is touched.
            myConnection.Open()

            ' A path beginning ".\" is resolved against the executable's folder instead of the
            ' current directory; only the first occurrence is replaced.
            If pSQLfile.StartsWith(".\") Then pSQLfile = Replace(pSQLfile, ".\", My.Application.Info.DirectoryPath & "\", 1, 1)
            Dim pSQL As String = My.Computer.FileSystem.ReadAllText(pSQLfile, System.Text.Encoding.Default)
            If pParams.Count > 0 Then pSQL = Add_Params_To_SQLquery(pSQL)

            myCommand.SelectCommand.Connection = myConnection
            myCommand.SelectCommand.CommandType = CommandType.Text
            myCommand.SelectCommand.CommandText = pSQL
            ' Zero means no command timeout, so long scripts are waited on indefinitely.
            myCommand.SelectCommand.CommandTimeout = 0
            'Add query text to a file for Debug reasons
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\tmp_EXEC_SQL.sql", pSQL, False)

            ' 4. Execute query    
            myCommand.SelectCommand.ExecuteNonQuery()

            myCommand.Dispose()
            myCommand = Nothing

            myConnection.Dispose()
            myConnection = Nothing

            pOK = True
        Catch ex As Exception
            ' Any failure lands here, such as a missing file, a connection error or a SQL error.
            ' s_ERROR logs it and writes False to Result.txt.
            pOK = False
            BackgroundWorker.CancelAsync()
            s_ERROR(ex.Message, ex.StackTrace)
            ' The null-conditional calls matter because the success path sets both variables to
            ' Nothing after disposing them.
            myCommand?.Dispose()
            myConnection?.Dispose()
        End Try
    End Sub

    Private Function Add_Params_To_SQLquery(pSQL As String) As String
        Try
            Dim pNewSQL As String = pSQL
            For i As Integer = 0 To pParams.Count - 1
                pNewSQL = Replace(pNewSQL, "@p" & (i + 1).ToString, pParams(i), Compare:=CompareMethod.Text)
            Next
            Return pNewSQL
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Raised on the UI thread after DoWork returns, whether or not it failed.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted( _
        ByVal sender As System.Object, _
        ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles BackgroundWorker.RunWorkerCompleted
        Try
            pISrunning = False
            S_RESULT()

            ' On failure the window stays open and shows Button1 so the user can open the log. On
            ' success the tray icon is removed and the form closes.
            If pOK = False Then
                Panel_Wait.Visible = False
                Button1.BringToFront()
                Button1.Visible = True
                Me.WindowState = FormWindowState.Normal
            Else
                NotifyIcon.Dispose()
                Me.Close()
            End If
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a timestamped block to ERRORS.LOG and overwrites Result.txt with False. Because of
    ''' this, any logged error, even one from a UI handler, marks the run as failed.
    ''' </summary>
    Private Sub s_ERROR(pGeneral As String, pDetails As String)
        Try
            Dim pERROR As String = vbNewLine
            pERROR = pERROR & Now.ToString & vbNewLine
            pERROR = String.Format("{0}GENERAL: {1}{2}", pERROR, pGeneral, vbNewLine)
            pERROR = String.Format("{0}DETAILS: {1}{2}", pERROR, pDetails, vbNewLine)
            pERROR = pERROR & "-------------------------------------------------------------------------------------------"

            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\ERRORS.LOG", pERROR, True)

            pOK = False
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\Result.txt", pOK.ToString, False)
        Catch ex As Exception
            'The log or the result can't be written: reporting that through s_ERROR again would never end
        End Try
    End Sub

    Private Sub NotifyIcon_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseClick
        Try
            Me.WindowState = FormWindowState.Normal
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites Result.txt with pOK. On success it also overwrites ERRORS.LOG with a single
    ''' success line, which discards entries from earlier runs.
    ''' </summary>
    Private Sub S_RESULT()
        Try
            My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\Result.txt", pOK.ToString, False)
            If pOK Then
                My.Computer.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\ERRORS.LOG", Now.ToString & vbNewLine & "THE COMMAND EXECUTED SUCCESSFULLY", False)
            End If
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens ERRORS.LOG with the program the shell associates with it, then removes the tray icon
    ''' and ends the process.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            System.Diagnostics.Process.Start(My.Application.Info.DirectoryPath & "\ERRORS.LOG")
            NotifyIcon.Dispose()
            End
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards to LinkLabel1_LinkClicked, which opens the web address in the default browser.
    ''' </summary>
    Private Sub LinkLabel_SS_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_SS.LinkClicked
        LinkLabel1_LinkClicked(sender, e)

    End Sub

    Private Sub LinkLabel1_LinkClicked_1(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Process.Start("https://bratevik-hellas.example")
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Try
            Process.Start("https://bratevik-hellas.example")
        Catch ex As Exception
            s_ERROR(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
