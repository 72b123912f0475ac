' Plain message classes, each built through its constructor to carry one or two values between
' parts of the presentation layer. They are grouped into two namespaces by window.
' CloseDialogMessage exists in both with the same shape, so code that uses it must name the right
' namespace.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Input

Namespace Messages.SetupStarterWindow
''' <summary>
''' Carries the cursor to apply. MyBase.New() only calls the Object constructor, the same as leaving
''' it out.
''' </summary>
Public Class ChangeCursorMessage
    Public Property Cursor As Cursor

    Public Sub New(_cursor As Cursor)
        MyBase.New()
        Me.Cursor = _cursor
    End Sub
End Class

Public Class CloseDialogMessage
    Public Property SomeText As String

    Public Sub New(_someText As String)
        Me.SomeText = _someText
    End Sub
End Class

''' <summary>
''' Wraps the original event arguments unchanged, so a receiver reads the new size from e.
''' </summary>
Public Class SizeChangedMessage
    Public Property e As SizeChangedEventArgs

    Public Sub New(_e As SizeChangedEventArgs)
        Me.e = _e
    End Sub
End Class

End Namespace

Namespace Messages.StarterWindow
''' <summary>
''' The constructor sets nothing, so DialogResult stays Nothing until a sender assigns it.
''' </summary>
Public Class CancelInSelectColorWindowMessage
    Public Property DialogResult As Boolean?

    Public Sub New()
        MyBase.New()
    End Sub
End Class

Public Class ChangeCultureInfo
    Public Property CultureInfo As CultureInfo

    Public Sub New(_CultureInfo As CultureInfo)
        MyBase.New()
        Me.CultureInfo = _CultureInfo
    End Sub
End Class

Public Class CloseDialogMessage
    Public Property SomeText As String

    Public Sub New(_someText As String)
        Me.SomeText = _someText
    End Sub
End Class

Public Class HideDialogMessage
    Public Property SomeText As String

    Public Sub New(_someText As String)
        Me.SomeText = _someText
    End Sub
End Class

Public Class OkInSelectColorWindowMessage

    Public Property DialogResult As Boolean?

    Public Sub New()
        MyBase.New()
    End Sub
End Class

Public Class SelectColorMessage

    Public Property DialogResult As Boolean?
    Public Property StarterViewModel As StarterViewModel

    ''' <summary>
    ''' ToString is called on the view model for the trace line, so passing Nothing throws a
    ''' NullReferenceException during construction.
    ''' </summary>
    Public Sub New(_StarterViewModel As StarterViewModel, _DialogResult As Boolean?)
        Me.StarterViewModel = _StarterViewModel

        Me.DialogResult = _DialogResult

        Trace.WriteLine("SelectColorMessage created with StarterViewModel: " & Me.StarterViewModel.ToString())
    End Sub

End Class

Public Class ShowDialogMessage
    Public Property SomeText As String

    Public Sub New(_someText As String)
        Me.SomeText = _someText
    End Sub

End Class

''' <summary>
''' Carries the view model to be used with the setup versions window.
''' </summary>
Public Class ShowInstanceOfSetupVersionsWindow
    Public Property StarterViewModel As StarterViewModel

    Public Sub New(_StarterViewModel As StarterViewModel)
        Me.StarterViewModel = _StarterViewModel
    End Sub

End Class
End Namespace
