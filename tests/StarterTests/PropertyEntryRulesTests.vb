Imports System.ComponentModel
Imports Common.WpfCustomControlLib.SimplePropertyGrid
Imports Xunit

''' <summary>
''' Tests the rules that PropertyEntry reads from attributes on Part: numeric step and range for the
''' spinner commands, visibility tied to Kind, and enabling tied to Measured. Kind and Measured
''' raise PropertyChanged so that the entries naming them can pick up a change of value.
''' </summary>
Public Class PropertyEntryRulesTests

    Public Class Part
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _kind As Integer
        Public Property Kind As Integer
            Get
                Return _kind
            End Get
            Set(value As Integer)
                _kind = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Kind)))
            End Set
        End Property

        Private _measured As Boolean
        Public Property Measured As Boolean
            Get
                Return _measured
            End Get
            Set(value As Boolean)
                _measured = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Measured)))
            End Set
        End Property

        ''' <summary>
        ''' Tolerance starts at 1.9, inside the range 0 to 2, so a single step upwards leaves the
        ''' range.
        ''' </summary>
        <NumericRange(0, 2), NumericIncrement(0.25)>
        Public Property Tolerance As Double = 1.9
        <NumericIncrement(0.00001)>
        Public Property Fine As Double
        <NumericIncrement(0)>
        Public Property Count As Integer
        <VisibleWhen(NameOf(Kind), 1)>
        Public Property Radius As Double
        <VisibleWhen(NameOf(Kind), 1, VisibleWhenMatch.NotEqual)>
        Public Property Width As Double
        <DependsOn(NameOf(Measured))>
        Public Property Deviation As Double
        <DependsOn(NameOf(Measured), True)>
        Public Property Nominal As Double
    End Class

    Private Shared Function Entry(source As Part, name As String) As PropertyEntry
        ' Each entry wraps one property descriptor of the given Part, so commands on it change
        ' that Part.
        Return New PropertyEntry(source, TypeDescriptor.GetProperties(source)(name))
    End Function

    <Fact>
    Public Sub NumericIncrementAndRange_StepAndClamp()
        Dim part As New Part
        Dim tolerance = Entry(part, NameOf(Part.Tolerance))
        ' 1.9 + 0.25 = 2.15 lies above the maximum, so the value is clamped to 2.0.
        tolerance.IncrementCommand.Execute(Nothing)
        Assert.Equal(2.0, part.Tolerance)
        tolerance.DecrementCommand.Execute(Nothing)
        ' 2.0 - 0.25 = 1.75, inside the range, so the step is kept as it is.
        Assert.Equal(1.75, part.Tolerance)
        Entry(part, NameOf(Part.Fine)).IncrementCommand.Execute(Nothing)
        ' Starting from 0, one step of 0.00001 must come out exact and not be rounded away.
        Assert.Equal(0.00001, part.Fine)
        ' An increment of 0 means there is no step, so the entry shows no spinner.
        Assert.False(Entry(part, NameOf(Part.Count)).HasSpinner)
    End Sub

    <Fact>
    Public Sub VisibleWhen_FollowsTheOtherProperty()
        Dim part As New Part
        Dim radius = Entry(part, NameOf(Part.Radius))
        Dim width = Entry(part, NameOf(Part.Width))
        ' Kind starts at 0: Radius needs Kind = 1 and is hidden, Width needs Kind <> 1 and is
        ' shown.
        Assert.False(radius.IsVisible)
        Assert.True(width.IsVisible)
        part.Kind = 1
        Assert.True(radius.IsVisible)
        Assert.False(width.IsVisible)
    End Sub

    <Fact>
    Public Sub DependsOn_EnablesWhenTruthy_OrFalsyWhenInverted()
        Dim part As New Part
        Dim deviation = Entry(part, NameOf(Part.Deviation))
        Dim nominal = Entry(part, NameOf(Part.Nominal))
        ' Measured starts False, so Deviation is disabled and the inverted Nominal is enabled;
        ' setting it True swaps both.
        Assert.False(deviation.IsEnabled)
        Assert.True(nominal.IsEnabled)
        part.Measured = True
        Assert.True(deviation.IsEnabled)
        Assert.False(nominal.IsEnabled)
    End Sub

End Class
