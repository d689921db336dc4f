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
