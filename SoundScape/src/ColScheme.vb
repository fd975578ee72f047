' Shared colours for the main labels and the dB background.
Imports System.Drawing

Public Class ColScheme
    Public Shared MainLabels As Color = Color.FromArgb(255, 224, 224, 224)
    Public Shared dBBack As Color = Color.FloralWhite

End Class
