''' <summary>
''' A slider that reports every move at once through ValueChangedImmediate, and through
''' ValueChanged only after the user has left it still for delayValue ms, so the camera is not sent
''' every step. A value set from code raises ValueChanged at once when it changes.
''' </summary>
Public Class ScrollSlow
    Inherits System.Windows.Forms.UserControl

    Public Event ValueChangedImmediate(ByVal Value As Integer)
    Public Event ValueChanged(ByVal Value As Integer)

    Private WithEvents Bar As New HScrollBar With {.Dock = DockStyle.Fill, .Minimum = 0, .Maximum = 100}
    Private WithEvents Delay As New Timer With {.Interval = 500}

    Public Sub New()
        Controls.Add(Bar)
    End Sub

    Public Property delayValue() As Integer
        Get
            Return Delay.Interval
        End Get
        Set(ByVal Value As Integer)
            Delay.Interval = Math.Max(1, Value)
        End Set
    End Property

    ''' <summary>
    ''' The highest value the user can reach, although the scroll bar itself needs LargeChange - 1
    ''' more than that.
    ''' </summary>
    Public Property Max() As Integer
        Get
            Return Bar.Maximum - Bar.LargeChange + 1
        End Get
        Set(ByVal Value As Integer)
            If Bar.Value > Value Then Bar.Value = Math.Max(Bar.Minimum, Value)
            Bar.Maximum = Value + Bar.LargeChange - 1
        End Set
    End Property

    Public Property Min() As Integer
        Get
            Return Bar.Minimum
        End Get
        Set(ByVal Value As Integer)
            Bar.Minimum = Value
        End Set
    End Property

    Public Property LargeChange() As Integer
        Get
            Return Bar.LargeChange
        End Get
        Set(ByVal Value As Integer)
            Dim OldMax As Integer = Max
            Bar.LargeChange = Value
            Max = OldMax
        End Set
    End Property

    Public Property SmallChange() As Integer
        Get
            Return Bar.SmallChange
        End Get
        Set(ByVal Value As Integer)
            Bar.SmallChange = Value
        End Set
    End Property

    ''' <summary>
    ''' Set from code, the value is kept between Min and Max and raises both events at once when it
    ''' changes.
    ''' </summary>
    Public Property value() As Integer
        Get
            Return Bar.Value
        End Get
        Set(ByVal NewValue As Integer)
            NewValue = Math.Max(Min, Math.Min(Max, NewValue))
            If NewValue = Bar.Value Then Exit Property
            Delay.Stop()
            Bar.Value = NewValue
            RaiseEvent ValueChangedImmediate(NewValue)
            RaiseEvent ValueChanged(NewValue)
        End Set
    End Property

    Private Sub Bar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles Bar.Scroll
        ' The end of a drag repeats the value already reported.
        If e.Type = ScrollEventType.EndScroll Then Exit Sub
        RaiseEvent ValueChangedImmediate(e.NewValue)
        ' Each move starts the wait again, so only the last value of a quick run is reported.
        Delay.Stop()
        Delay.Start()
    End Sub

    Private Sub Delay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Delay.Tick
        Delay.Stop()
        RaiseEvent ValueChanged(Bar.Value)
    End Sub

End Class
