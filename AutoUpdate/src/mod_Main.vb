' Entry point of the updater. It first waits briefly for running OBERON and OBERON Center
' processes to close, then kills any that remain. It then runs the update through
' AutoUpdateOBERON, with a CounterWatch collecting errors and a description. Depending on the
' outcome, it reports a problem, offers a reboot, or starts both programs again. Finally it closes
' the window and rewrites AutoDatabaseUpdateLog.txt from the counter's errors and warnings.
Imports System.IO
Imports System.Text
Imports AutoUpdate.API
Imports AutoUpdate.Basic
Imports AutoUpdate.CodeDom
Imports AutoUpdate.Exceptions
Imports AutoUpdate.IO
Imports AutoUpdate.Timers
Module mod_Main

<STAThread>
Public Sub Main()
' Every runtime error in Main is skipped and execution continues with the next statement, so a
' failed kill, start or log write does not stop the steps after it.
On Error Resume Next
	
Dim win As frm_Main = Nothing
Dim fs As FileStream
Dim sw As StreamWriter
Dim ex As ZalvonoException
Dim oberonExePath As String
Dim oberonCenterExePath As String
Dim updater As AutoUpdateOBERON
Dim cw As New CounterWatch
Dim updateDescription As String
Dim updateLogPath As String

	win = New frm_Main
	win.Show
	' Polls every 500 ms and leaves as soon as neither process name is found, or once
	' IsTimeOut(startTicks, 4000) is true.
	Dim startTicks As Integer = My.Computer.Clock.TickCount
	Do
		If IsTimeOut(startTicks, 4000) Then Exit Do
		Pause(500)
		
		Dim frm_OBERON_exists As Boolean = False
		Dim oberonProcesses As Process() = Process.GetProcessesByName("OBERON")
			If (oberonProcesses IsNot Nothing) AndAlso (oberonProcesses.Length > 0) Then
				frm_OBERON_exists = True
			Else
				Dim oberonCenterProcesses As Process() = Process.GetProcessesByName("OBERON Center")
				If (oberonCenterProcesses IsNot Nothing) AndAlso (oberonCenterProcesses.Length > 0) Then
					frm_OBERON_exists = True
				Else
					If (Not frm_OBERON_exists) Then
						Exit Do
					End If
				End If
			End If
	Loop
	
dim rebootCount as Integer = 0

	' Anything still running after the wait is ended, and waited for up to 4000 ms, so its files
	' are free to be replaced.
	For Each p As Process In Process.GetProcessesByName("OBERON")  ' do not localize
		p.Kill
		p.WaitForExit(4000)
	Next

	For Each p As Process In Process.GetProcessesByName("OBERON Center")  ' do not localize
		p.Kill
		p.WaitForExit(4000)
	Next

	updater = New AutoUpdateOBERON
	' rebootCount receives the count of files left unreplaced because they were in use; nonzero
	' leads to the reboot prompt.
	ex = updater.ExecuteCommandFromFile(cw, rebootCount)
	
	updateDescription = cw.GetDescription(False)
	' A description of, say, 2000 characters is cut to its first 1500, followed by " ...".
	If Len(updateDescription) > 1500 Then
		updateDescription = updateDescription.Substring(0, 1500) & " ..."
	End If
	
	' A failed command shows only the critical message, with no reboot prompt and no restart.
	' Errors counted by cw are also reported, but reboot or restart handling still follows.
	If Not ex.Result Then
		win.TopMost = False
		MsgBox("Pri dokončení aktualizovania systému OBERON došlo k problému." & vbNewLine & vbNewLine & updateDescription, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Aktualizácia systému OBERON")
	Else
		
	if cw.Errors <> 0 Then
		win.TopMost = False
		MsgBox("Pri aktualizácii systému OBERON došlo k problému." & vbNewLine & vbNewLine & updateDescription, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "Aktualizácia systému OBERON")
	End If
	
dim mb As MsgBoxResult
	If rebootCount <> 0 Then
		win.TopMost = False
		mb = MsgBox(String.Format("Pri aktualizovaní OBERON-u neboli niektoré súbory nahradené (celkom {1}), pretože sú v tejto chvíli používané. Pre dokončenie aktualizácie je potrebné reštartovať počítač.{0}{0}Reštartovať počítač?", vbNewLine, rebootCount), MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Aktualizácia systému OBERON")
		If mb = MsgBoxResult.Yes Then
			ExitWindows(ExitWindowsAction.Restart, True)
		End If
	Else
		win.TopMost = False
		' Both programs are started again from the updater's own directory only when no files were
		' left unreplaced.
		oberonExePath = Path.Combine(My.Application.Info.DirectoryPath, "OBERON.exe")  ' do not localize
		Process.Start(oberonExePath)

		oberonCenterExePath = Path.Combine(My.Application.Info.DirectoryPath, "OBERON Center.exe")  ' do not localize
		Process.Start(oberonCenterExePath)
	End If

	End If
	
	If updater IsNot Nothing Then
		updater = Nothing
	End If	

	If win IsNot Nothing Then
		win.Dispose
		win = Nothing
	End If

	' The log is rebuilt on each run. Any existing file is deleted and then created again, written
	' with Encoding.Default. FileShare.ReadWrite lets other processes open it during the write.
	updateLogPath = Path.Combine(My.Application.Info.DirectoryPath, "AutoDatabaseUpdateLog.txt")  ' do not localize
	If File.Exists(updateLogPath) Then
		ex = Files.DeleteFile(updateLogPath)
	End If

	fs = New FileStream(updateLogPath, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
	sw = New StreamWriter(fs, Encoding.Default)
	sw.WriteLine(cw.GetErrorsAndWarningsDescription(False))
	sw.Flush
	sw.Dispose
	sw = Nothing
	fs.Dispose		
	fs = Nothing
	
	End
End Sub 

End Module
