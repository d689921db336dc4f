Option Strict Off
Option Explicit On
#Region "DriveInfo構造体"

''' <summary>
''' A value type, so assigning it copies all five fields.
''' </summary>
Public Structure T_DriveInfo
  Dim Name As String
  Dim Format As String
  Dim DriveType As String
  Dim Youryo As Long
  Dim ZanRyo As Long
End Structure

#End Region


#Region "MediaFlag構造体"

Public Structure T_MediaFlag
  Dim DvdRam1 As Long
  Dim DvdRam2 As Long
  Dim Floppy1 As Long
  Dim CD1 As Long
End Structure

#End Region

Module ModVariables

  ''' <summary>
  ''' The application folder. frmMain sets it when it loads; ModVelmeLinProtocol finds
  ''' PROTOCOL.INI there.
  ''' </summary>
  Public G_MyPath As String = ""
  ''' <summary>
  ''' Above 0, the protocol analysis writes its debug lines to the log.
  ''' </summary>
  Public G_Debug As Integer = 0
  ''' <summary>
  ''' The highest child-unit channel number, within the arrays sized by GC_ALLCH_MAX.
  ''' </summary>
  Public G_NumKOKI As Integer = GC_ALLCH_MAX

End Module
