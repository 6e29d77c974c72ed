Imports System.Reflection

' Gemeinsame Hilfen der Tests: private Teile des Formulars erreichen, Meldungen schließen
Module Hilfen
    Private Const Alle As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ' Private Prozedur des Objekts aufrufen
    Function Aufrufen(ByVal obj As Object, ByVal Name As String, ParamArray Argumente() As Object) As Object
        Return obj.GetType.GetMethod(Name, Alle).Invoke(obj, Argumente)
    End Function

    ' Privates Feld lesen bzw. setzen
    Function Feld(ByVal obj As Object, ByVal Name As String) As Object
        Return obj.GetType.GetField(Name, Alle).GetValue(obj)
    End Function
    Sub Feld(ByVal obj As Object, ByVal Name As String, ByVal Wert As Object)
        obj.GetType.GetField(Name, Alle).SetValue(obj, Wert)
    End Sub

    ' Ein Ordner der Tests im Temp-Verzeichnis, leer angelegt
    Function TestOrdner(ByVal Name As String) As String
        Dim p = Path.Combine(Path.GetTempPath, "bimeasy-test", Name)
        If Directory.Exists(p) Then Directory.Delete(p, True)
        Directory.CreateDirectory(p)
        Return p
    End Function

    ' Der Wizard wie von main vorbereitet: Temp-Ordner, INI im Windows-Ordner, Allplan-Pfade der Stand-ins
    Function WizardStarten(ByVal Name As String) As Form_Wizard
        PfadTmp = TestOrdner(Name)
        iniWindows.Pfad = PfadTmp & "\" & ProgrammKurz & ".ini"
        GetAllplanPath(ProgrammVersion.ToString, False, False, Allpl_PathProgram, Allpl_PathProgramData,
                       Allpl_PathNet, Allpl_PathData, Allpl_PathUser, Allpl_PathPrjDat, Allpl_64isBit, Allpl_Admin,
                       Allpl_Workgroup, Allpl_NameMachine, Allpl_NameUser, Allpl_ErrInfo, Allpl_WorkgroupCheckedOut, PfadTmp)
        Dim f As New Form_Wizard
        f.Show() : Application.DoEvents()
        Return f
    End Function

    ' Wartet höchstens Sekunden, bis die Bedingung gilt
    Function Warten(ByVal Bedingung As Func(Of Boolean), ByVal Sekunden As Double) As Boolean
        Dim Ende = Now.AddSeconds(Sekunden)
        Do Until Bedingung() OrElse Now > Ende
            Threading.Thread.Sleep(100) : Application.DoEvents()
        Loop
        Return Bedingung()
    End Function

    ' Der Öffner des Stand-ins hat das Ziel bekommen (stubs/bin/xdg-open schreibt es ins Log)
    Function Geoeffnet(ByVal Ziel As String) As Boolean
        Dim Log = Path.GetTempPath & "xdg-open.log"
        Return Warten(Function() File.Exists(Log) AndAlso File.ReadAllText(Log).Contains(Ziel), 10)
    End Function
End Module

' Schließt Meldungsfenster (MsgBox), sobald sie erscheinen, und merkt sich ihre Texte
Class Meldungen
    Implements IDisposable
    Public Texte As New List(Of String)
    Private WithEvents Uhr As New Timer With {.Interval = 50, .Enabled = True}

    Private Sub Uhr_Tick(sender As Object, e As EventArgs) Handles Uhr.Tick
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToList
            Texte.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
            f.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Dispose()
    End Sub
End Class
