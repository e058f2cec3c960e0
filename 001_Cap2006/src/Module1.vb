' Declares program-wide state as public module fields, with no methods. A VB module's members are
' shared and visible across the project without qualification, so any code can read or change
' these values.
#Region "Imports statements"
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO.File
Imports System.Math
Imports System.DateTime
Imports System.TimeSpan
Imports System.String
Imports System.IO.Ports
Imports System.Threading.Interlocked
#End Region

Module Module1

    ''' <summary>
    ''' Numeric fields start at zero and string fields at Nothing until other code assigns them.
    ''' </summary>
    Public cnt1 As Long, cnt2 As Long, cnt3 As Long, cnt4 As Long, cnt5 As Long, cnt6 As Long, cnt7 As Long, lrecl As Long
    Public sw1 As Long, sw2 As Long, sw3 As Long, sw4 As Long
    Public a As Long, b As Long, c As Long, d As Long, e As Long, f As Long, g As Long, h As Long
    Public rec1S As String, rec2S As String, rec3S As String, rec4S As String
    Public CTCAP1 As String, MICRO2CAP As String
    Public a1S As String, a3S As String, c1S As String, c2S As String
    Public time1 As String, time2 As String, time3 As String, date1 As String, date2 As String
    Public SCAL As Double, SCA2 As Double, PRICE As Double, COL As Double
    Public C00 As Long, C01 As Long, C02 As Long, C03 As Long, C04 As Long, C05 As Long
    Public C06 As Long, C07 As Long, C08 As Long, C09 As Long, C10 As Long, C11 As Long
    ''' <summary>
    ''' VB array bounds are upper indices, so each of these arrays has 21 elements, indexed 0 to 20,
    ''' while st2 has 18, indexed 0 to 17.
    ''' </summary>
    Public CKTS(20) As String, BK(20) As String
    Public PF(20) As String, LV(20) As String
    Public HL(20) As String, LL(20) As String, st2(17) As String
    Public FileNameS As String, ast As String, bst As String, cst As String, dst As String, est As String, fst As String, gst As String, hst As String
    Public CoNameS As String, appendto As String, temp1 As String, temp2 As String, temp3 As String
    ''' <summary>
    ''' comport1 stays Nothing until a SerialPort instance is assigned, so using it before then
    ''' throws a NullReferenceException.
    ''' </summary>
    Public comport1 As SerialPort, i As Integer, j As Integer, k As Integer, eoj As Integer, vlo As Integer, vhi As Integer
    Public st1 As String, st3 As String, FileName2 As String, parm01 As String, parm02 As String, parm03 As String, parm04 As String
End Module
