Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Module ModQueueRecvVelmeLin

  ''' <summary>
  ''' One queue is shared by every caller of this module, in first-in, first-out order.
  ''' </summary>
  Dim Loc_QueueRecvVelmeLin As New Queue(Of String)
  '------------------------------------------------------------------------
  '	関数名	: DoSetQueueRecvVelmeLin_CheckMax(ByVal sMsg As String)
  '------------------------------------------------------------------------
  Public Sub DoSetQueueRecvVelmeLin_CheckMax(ByVal sMsg As String)
    ' The limit is checked before adding, so up to 101 messages can be held; adding to a queue of
    ' 101 clears it, leaving only the new message.
    If DoRetQueueCntRecvVelmeLin() > 100 Then
      Call DoClearQueueRecvVelmeLin()
    End If
    Call DoSetQueueRecvVelmeLin(sMsg)

  End Sub
  '------------------------------------------------------------------------
  '	関数名	: DoIfMAXQueueRecvVelmeLin() As Boolean
  '------------------------------------------------------------------------
  Public Function DoIfMAXQueueRecvVelmeLin() As Boolean
    ' Uses the same limit as DoSetQueueRecvVelmeLin_CheckMax, so True means the next checked add
    ' will discard every queued message.
    If DoRetQueueCntRecvVelmeLin() > 100 Then
      Return True
    Else
      Return False
    End If
  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoSetQueueRecvVelmeLin(ByVal sMsg As String)
  '------------------------------------------------------------------------
  Public Sub DoSetQueueRecvVelmeLin(ByVal sMsg As String)
    Try
      ' Any exception from Enqueue is discarded, and the message is not queued.
      Loc_QueueRecvVelmeLin.Enqueue(sMsg)
    Catch ex As Exception
    End Try
  End Sub

  '------------------------------------------------------------------------
  '	関数名	: Function DoRetQueueCntRecvVelmeLin() As Integer
  '------------------------------------------------------------------------
  Public Function DoRetQueueCntRecvVelmeLin() As Integer
    Return (Loc_QueueRecvVelmeLin.Count)
  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoGetQueueRecvVelmeLin() As String
  '	機能	: VelmeLin Recv Queue の 受け取り
  '------------------------------------------------------------------------
  Public Function DoGetQueueRecvVelmeLin() As String

    Dim sRetVal As String
    Try
      ' An empty queue returns "", so a caller cannot tell an enqueued empty string from no
      ' message.
      If DoRetQueueCntRecvVelmeLin() < 1 Then
        sRetVal = ""
      Else
        sRetVal = Loc_QueueRecvVelmeLin.Dequeue
      End If
    Catch ex As Exception
      sRetVal = ""
    End Try
    Return sRetVal

  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoClearQueueRecvVelmeLin()
  '------------------------------------------------------------------------
  Public Sub DoClearQueueRecvVelmeLin()
    ' The count is rechecked after DoEvents, so the loop ends only when the queue is seen empty.
    Do While DoRetQueueCntRecvVelmeLin() > 0
      Loc_QueueRecvVelmeLin.Clear()
      Application.DoEvents()
    Loop
  End Sub
End Module

Module ModQueueMDD
  ''' <summary>
  ''' Exceeding this count, not reaching it, triggers the clear.
  ''' </summary>
  Private Const C_MAX_MDD_QUEUE As Integer = 1500
  Dim Loc_QueueVelmeLinMDD As New Queue(Of String)

  '------------------------------------------------------------------------
  '	関数名	: DoSetQueueVelmeLinMDD_CheckMax(ByVal sMsg As String)
  '------------------------------------------------------------------------
  Public Sub DoSetQueueVelmeLinMDD_CheckMax(ByVal sMsg As String)
    ' The check runs before adding, so up to 1501 records can be held; the next add then clears
    ' them all.
    If DoRetQueueCntVelmeLinMDD() > C_MAX_MDD_QUEUE Then
      Call DoClearQueueVelmeLinMDD()
    End If
    Call DoSetQueueVelmeLinMDD(sMsg)

  End Sub

  '------------------------------------------------------------------------
  '	関数名	: DoIfMAXQueueVelmeLinMDD() As Boolean
  '------------------------------------------------------------------------
  Public Function DoIfMAXQueueVelmeLinMDD() As Boolean
    If DoRetQueueCntVelmeLinMDD() > C_MAX_MDD_QUEUE Then
      Return True
    Else
      Return False
    End If
  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoSetQueueVelmeLinMDD(ByVal sMsg As String)
  '------------------------------------------------------------------------
  Public Sub DoSetQueueVelmeLinMDD(ByVal sMsg As String)
    Try
      Loc_QueueVelmeLinMDD.Enqueue(sMsg)
    Catch ex As Exception
    End Try
  End Sub

  '------------------------------------------------------------------------
  '	関数名	: Function DoRetQueueCntVelmeLinMDD() As Integer
  '------------------------------------------------------------------------
  Public Function DoRetQueueCntVelmeLinMDD() As Integer
    Return (Loc_QueueVelmeLinMDD.Count)
  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoGetQueueVelmeLinMDD() As String
  '	機能	: VelmeLin MDD Queue の 受け取り
  '------------------------------------------------------------------------
  Public Function DoGetQueueVelmeLinMDD() As String

    Dim sRetVal As String
    Try
      If DoRetQueueCntVelmeLinMDD() < 1 Then
        sRetVal = ""
      Else
        sRetVal = Loc_QueueVelmeLinMDD.Dequeue
      End If
    Catch ex As Exception
      sRetVal = ""
    End Try
    Return sRetVal

  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoClearQueueVelmeLinMDD()
  '------------------------------------------------------------------------
  Public Sub DoClearQueueVelmeLinMDD()
    Do While DoRetQueueCntVelmeLinMDD() > 0
      Loc_QueueVelmeLinMDD.Clear()
      Application.DoEvents()
    Loop
  End Sub


End Module

Module ModQueueDisp
  ''' <summary>
  ''' Every frame received from the unit waits here until frmMain.tmrDisp shows it in the list.
  ''' Exceeding this count, not reaching it, triggers the clear.
  ''' </summary>
  Private Const C_MAX_DISP_QUEUE As Integer = 100
  Dim Loc_QueueDisp As New Queue(Of String)

  '------------------------------------------------------------------------
  '	関数名	: DoSetQueueDisp_CheckMax(ByVal sMsg As String)
  '------------------------------------------------------------------------
  Public Sub DoSetQueueDisp_CheckMax(ByVal sMsg As String)
    If DoRetQueueCntDisp() > C_MAX_DISP_QUEUE Then
      Loc_QueueDisp.Clear()
    End If
    ' As in the queues above, an exception from Enqueue loses only this message.
    Try
      Loc_QueueDisp.Enqueue(sMsg)
    Catch ex As Exception
    End Try
  End Sub

  '------------------------------------------------------------------------
  '	関数名	: Function DoRetQueueCntDisp() As Integer
  '------------------------------------------------------------------------
  Public Function DoRetQueueCntDisp() As Integer
    Return (Loc_QueueDisp.Count)
  End Function

  '------------------------------------------------------------------------
  '	関数名	: DoGetQueueDisp() As String
  '	機能	: 表示 Queue の 受け取り
  '------------------------------------------------------------------------
  Public Function DoGetQueueDisp() As String
    Try
      If DoRetQueueCntDisp() > 0 Then Return Loc_QueueDisp.Dequeue
    Catch ex As Exception
    End Try
    Return ""
  End Function

End Module
