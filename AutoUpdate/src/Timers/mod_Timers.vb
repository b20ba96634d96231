Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Namespace Timers
Public Module mod_Timers
#Region "Private Declarations..."
#End Region

    Public Sub Pause(uWaitMilisecond As Integer)
        On Error Resume Next
        Dim lTime As Integer
        lTime = My.Computer.Clock.TickCount
        While True
            If IsTimeOut(lTime, uWaitMilisecond) Then Exit While
            ' Pumps window messages so the form stays responsive during this busy wait.
            Call Application.DoEvents()
        End While
    End Sub

    '/*
    ' * Return true if startTicks and current time exceed msec.
    ' */
    Public Function IsTimeOut(startTicks As Integer, miliSeconds As Integer) As Boolean
        Try
            Dim diff As UInteger
            Dim nowTicks As UInteger

            ' 2^31 == (2^32)/2 == (UInteger.MaxValue+1)/2 == -Integer.MinValue
            Dim t1 As UInteger = CUInt(startTicks - CLng(Integer.MinValue))
            ' The tick count is shifted by 2^31 in Long arithmetic so that
            ' the signed range maps onto the unsigned range 0 .. 2^32-1.
            nowTicks = CUInt(My.Computer.Clock.TickCount - CLng(Integer.MinValue))
            If t1 <= nowTicks Then
                diff = nowTicks - t1
            Else
                ' Counter wrapped since start: t1 = 4294967290, nowTicks = 5 gives 4294967295 -
                ' 4294967285 = 10.
                diff = UInteger.MaxValue - (t1 - nowTicks)
            End If
            ' Strictly greater, so equal elapsed time is not yet a timeout.
            IsTimeOut = (diff > miliSeconds)
        Catch ex As Exception
            ' Any failure counts as timed out, so Pause cannot loop forever on an error.
            IsTimeOut = True
        End Try
    End Function


End Module
End Namespace
