''' <summary>
''' Event data carrying a UnitCollection. The one-unit constructor wraps that unit in a new
''' collection; the parameterless one leaves Units as Nothing.
''' </summary>
Public Class UnitEventArgs
    Inherits EventArgs

    Property Units As UnitCollection

    Public Sub New()
    End Sub

    Public Sub New(unit As Unit)
        Me.Units = New UnitCollection
        Me.Units.Add(unit)
    End Sub
End Class
