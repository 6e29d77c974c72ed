' Startbild mit Fortschritt, von Modul_Start.main gezeigt und geschlossen
Public Class Form_Extract
End Class
