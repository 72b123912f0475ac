' Packs a CultureInfo into a message object. The constructor stores it in a publicly settable
' property.
Imports System.Globalization


Namespace Messages.StarterWindow

    Public Class SwitchLanguageMessage

        Public Property CultureInfo As CultureInfo

        Public Sub New(_CultureInfo As CultureInfo)
            Me.CultureInfo = _CultureInfo
        End Sub

    End Class

End Namespace
