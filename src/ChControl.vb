''' <summary>
''' The per-channel settings panel of the GX-6100 device window (ChControl1 to ChControl7). It is
''' the same channel panel as the EAGLE3 window's ChEAGLE3Control, whose designer still names
''' itself "ChControl".
''' </summary>
Public Class ChControl
    Inherits ChEAGLE3Control

End Class
