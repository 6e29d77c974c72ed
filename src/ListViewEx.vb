Namespace ListViewEmbeddedControls
Friend Class ListViewEx
    Inherits System.Windows.Forms.ListView

    ' Eingebettete Controls mit ihrer Zelle (X = Spalte, Y = Zeile)
    Private Zellen As New Dictionary(Of Control, Point)

    Public Sub AddEmbeddedControl(ByVal ctrl As Control, ByVal col As Integer, ByVal row As Integer)
        Zellen(ctrl) = New Point(col, row)
        If Not Controls.Contains(ctrl) Then Controls.Add(ctrl)
        ctrl.Visible = True
        NachVorn = True
        Anordnen()
    End Sub

    Public Function GetEmbeddedControl(ByVal col As Integer, ByVal row As Integer) As Control
        Return Zellen.FirstOrDefault(Function(z) z.Value = New Point(col, row)).Key
    End Function

    Public Sub RemoveEmbeddedControl(ByVal ctrl As Control)
        If ctrl IsNot Nothing AndAlso Zellen.Remove(ctrl) Then Controls.Remove(ctrl)
    End Sub

    Public Sub RemoveAllEmbeddedControls()
        For Each c In Zellen.Keys : Controls.Remove(c) : Next
        Zellen.Clear()
    End Sub

    ' Mono legt die Zeilenfläche beim Einblenden und Füllen über die Controls: danach wieder nach vorn
    Private NachVorn As Boolean

    ' Mono führt Kopf und Bildlaufleisten als Kind-Controls, die Zeilen liegen in item_control
    Private Shared ReadOnly MonoZeilen As Reflection.FieldInfo = GetType(ListView).GetField("item_control", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

    ' Jedes Control über seine Zelle legen; nicht ganz sichtbare Zellen über den Rand schieben,
    ' denn ein wieder sichtbar gesetztes Control liegt unter Mono hinter den Zeilen
    Private Sub Anordnen()
        Dim Bereich = If(MonoZeilen Is Nothing, ClientRectangle, CType(MonoZeilen.GetValue(Me), Control).Bounds)
        For Each z In Zellen
            If z.Value.Y < Items.Count AndAlso z.Value.X < Items(z.Value.Y).SubItems.Count Then
                Dim r = Items(z.Value.Y).SubItems(z.Value.X).Bounds
                r.Width = Columns(z.Value.X).Width ' Spalte 0 liefert sonst die ganze Zeile
                If Not Bereich.Contains(r) Then r.Y = -r.Height
                If z.Key.Bounds <> r Then z.Key.Bounds = r
            End If
        Next
        If NachVorn AndAlso Visible Then
            NachVorn = False
            For Each c In Zellen.Keys : c.SendToBack() : Next
        End If
    End Sub

    Protected Overrides Sub OnColumnWidthChanged(ByVal e As ColumnWidthChangedEventArgs)
        MyBase.OnColumnWidthChanged(e) : Anordnen()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e) : Anordnen()
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e) : NachVorn = True
    End Sub

    ' Scrollen (Leiste, Rad, Tasten) und Neuzeichnen, danach anordnen; unter Mono zählt hier das Neuzeichnen
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        Select Case m.Msg
            Case &HF, &H100, &H114, &H115, &H20A
                If Zellen.Count > 0 AndAlso IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf Anordnen))
        End Select
    End Sub

    #Region " Component-Designer-Generierter Code "

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Erforderlich für die Unterstützung des Komponenten-Designers
        If Not (container Is Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Komponenten-Designer erforderlich.
        InitializeComponent()
        ' Mono: die Bildlaufleisten sind eigene Controls, jeder Bildlauf (auch EnsureVisible, TopItem) ändert ihren Wert
        For Each n In {"v_scroll", "h_scroll"}
            Dim sb = GetType(ListView).GetField(n, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If sb IsNot Nothing Then AddHandler CType(sb.GetValue(Me), ScrollBar).ValueChanged, Sub() Anordnen()
        Next

    End Sub

    'Die Komponente überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Erforderlich für den Komponenten-Designer.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Komponenten-Designer erforderlich.
    'Sie kann mit dem Komponenten-Designer bearbeitet werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    #End Region

End Class
End Namespace
