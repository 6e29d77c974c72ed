Imports System.Reflection

Namespace BIMeasy.Extensions
Module ExtensionMethods
    <System.Runtime.CompilerServices.Extension>
    Public Sub DoubleBuffered(dgv As System.Windows.Forms.ListView, ByVal setting As Boolean)
        Dim dgvType As Type = dgv.[GetType]()
        ' DoubleBuffered is a protected Control property, so only a NonPublic reflection lookup
        ' can reach it from outside the control.
        Dim pi = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' Nothing is passed because the property takes no index arguments.
        pi.SetValue(dgv, setting, Nothing)

    End Sub
End Module
End Namespace
