''' <summary>
''' Layernamen-Präfixe der Planelemente, die die Auswertung unterscheidet. Auf eine Aussengrenze
''' folgt nach "_" ihre Kategorie, z.B. AUSSENGRENZE_BEHEIZT.
''' </summary>
Public Class Declarations
    Public Const Aussengrenze As String = "AUSSENGRENZE"
    Public Const WandLine As String = "WANDLINIE"
    Public Const WandPoly As String = "WANDPOLY"
End Class
