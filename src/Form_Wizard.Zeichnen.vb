Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Threading

Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Auflösung der Anzeige ermitteln
    ''' </summary>
    ''' <returns>Bildpunkte pro Zoll (LOGPIXELSX)</returns>
    ''' <remarks>Sinn ist, bei 125% müssen die Texte größer werden und das ist mit der jetzigen Labelgröße nicht möglich</remarks>
    Public Function Aufloesung() As Integer
        ' Aktuelle Auflösung vom Monitor ermitteln
        ' und Instanz erzeugen
        On Error Resume Next
        ' Errors are skipped line by line, so if the device context cannot be obtained the
        ' function returns 0, not a DPI value.
        Dim MyGraphics As System.Drawing.Graphics
        MyGraphics = Me.CreateGraphics()
        ' While the HDC is held, the Graphics object must not be used for drawing. It has to be
        ' released before Dispose.
        Dim hdc As IntPtr = MyGraphics.GetHdc()
        ' At 100 % display scaling this is normally 96 and at 125 % it is 120, so callers can
        ' enlarge texts and labels from this value.
        Aufloesung = apiGetDeviceCaps(hdc, LOGPIXELSX)
        MyGraphics.ReleaseHdc(hdc)
        MyGraphics.Dispose()
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' A failing draw call does not stop the rest. The frame lines are still drawn.
        On Error Resume Next
        Dim Linie1 As Pen = New Pen(Specialcolor)
        Dim Linie2 As Pen = New Pen(Color.Black)
        ' This separator sits above the button row. With a client height of 400, a 23-pixel button
        ' and Rahmen 10, it is drawn at y = 400 - 23 - 20 = 357.
        e.Graphics.DrawLine(Linie1, 0, Me.ClientRectangle.Height - But_cancel.Height - 2 * Rahmen, Me.Width, Me.ClientRectangle.Height - But_cancel.Height - 2 * Rahmen) 'hier Farbe der Line ändern
        e.Graphics.DrawLine(Linie2, 0, 0, Me.Width, 0) 'oben waag-Rechte
        ' Pixel coordinates start at 0, so Height - 1 is the last visible row. A line at Height
        ' would fall outside the form.
        e.Graphics.DrawLine(Linie2, 0, Me.Height - 1, Me.Width, Me.Height - 1) 'unten waag-Rechte
        e.Graphics.DrawLine(Linie2, 0, 0, 0, Me.Height) ' links senkrecht-rechts
        ' Width - 1 keeps the right edge inside the form, matching the bottom line.
        e.Graphics.DrawLine(Linie2, Me.Width - 1, 0, Me.Width - 1, Me.Height) 'rechts senkrecht-rechts
        Linie1.Dispose() : Linie2.Dispose()
    End Sub

End Class
