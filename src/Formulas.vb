Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>Shared formulas and small helpers the CAD routines and the component classes call.</summary>
Public Module Formulas
    Public Const Deg2Rad As Double = Math.PI / 180
    Public Const PiOver2 As Double = Math.PI / 2
    ''' <summary>Set True to end a Pause early.</summary>
    Public exitFlag As Boolean

    Public Function DetermineIfDirectoryExists(ByVal strPath As String) As Boolean
        Return strPath <> "" AndAlso Directory.Exists(strPath)
    End Function

    Public Function DetermineIfFileExists(ByVal strFile As String) As Boolean
        Return strFile <> "" AndAlso File.Exists(strFile)
    End Function

    Public Function ArcCos(ByVal x As Double) As Double
        Return Math.Acos(x)
    End Function

    ''' <summary>The involute function, tan(a) - a, of an angle in radians.</summary>
    Public Function Inv(ByVal dblAngle As Double) As Double
        Return Math.Tan(dblAngle) - dblAngle
    End Function

    ''' <summary>The angle in radians whose involute is dblInv (Newton's method).</summary>
    Public Function InvInverse(ByVal dblInv As Double) As Double
        Dim a As Double = Math.Pow(3 * dblInv, 1 / 3)
        For i As Integer = 1 To 30
            Dim t As Double = Math.Tan(a)
            Dim da As Double = (t - a - dblInv) / (t * t)
            a -= da
            If Math.Abs(da) < 0.000000000001 Then Exit For
        Next
        Return a
    End Function

    ''' <summary>Turns (x, y) about (xc, yc) by dblAngle degrees, counterclockwise.</summary>
    Public Sub RotatePointDBL(ByRef x As Double, ByRef y As Double, ByVal xc As Double, ByVal yc As Double, ByVal dblAngle As Double)
        Dim a As Double = dblAngle * Deg2Rad
        Dim dx As Double = x - xc, dy As Double = y - yc
        x = xc + dx * Math.Cos(a) - dy * Math.Sin(a)
        y = yc + dx * Math.Sin(a) + dy * Math.Cos(a)
    End Sub

    ''' <summary>The direction from (x1, y1) to (x2, y2) in degrees, 0 to 360.</summary>
    Public Function CalculateLineAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Dim a As Double = GetLineAngle(x1, y1, x2, y2)
        Return If(a < 0, a + 360, a)
    End Function

    ''' <summary>The direction from (x1, y1) to (x2, y2) in degrees, -180 to 180.</summary>
    Public Function GetLineAngle(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Atan2(y2 - y1, x2 - x1) / Deg2Rad
    End Function

    Public Function CalculateLineLength(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
    End Function

    Public Function Length(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return CalculateLineLength(x1, y1, x2, y2)
    End Function

    ''' <summary>The Format$ pattern for a length: four decimals in inches, three in millimetres, one more for High.</summary>
    Public Function DecimalFormat(ByVal Units As ciUnits) As String
        Dim intPlaces As Integer = If(Units = ciUnits.Inches, 4, 3)
        If objOptions.Decimal_Places = Options.enmDecimalPlaces.High Then intPlaces += 1
        Return "0." & New String("0"c, intPlaces)
    End Function

    ''' <summary>Drawing notes are lettered in capitals.</summary>
    Public Function CadCase(ByVal strText As String) As String
        Return UCase(strText)
    End Function

    ''' <summary>Waits up to intMilliseconds while the window keeps painting; exitFlag ends it early.</summary>
    Public Sub Pause(ByVal intMilliseconds As Integer)
        Dim dtEnd As Date = Now.AddMilliseconds(intMilliseconds)
        Do While Now < dtEnd AndAlso Not exitFlag
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Module

''' <summary>The screen copy frmToleranceANSI's Capture uses.</summary>
Public Class GDI32
    Public Const SRCCOPY As Integer = &HCC0020
    <DllImport("gdi32.dll")>
    Public Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function
End Class
