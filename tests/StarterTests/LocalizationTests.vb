Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports Starter.Localization
Imports Xunit

''' <summary>
''' Checks the localized texts in six cultures. Every public String property of every Localize group
''' must give a non-blank text, and each culture other than de-DE must have a resource set of its
''' own. The file dialog filters built from these texts must split into label and pattern pairs.
''' Each check runs inside InCulture, which switches the thread's UI culture that the getters read.
''' </summary>
Public Class LocalizationTests

    ''' <summary>
    ''' de-DE is the one culture not required to have a resource set of its own.
    ''' </summary>
    Private Shared ReadOnly Cultures As String() = {"de-DE", "en-US", "it-IT", "es-ES", "pt-BR", "cs-CZ"}

    ' The groups' constructors show a WPF message box on failure, so the groups are created
    ' without running them; the getters read PCDStarter.ResourceManager with the thread's culture.
    Private Shared Function Uninitialized(Of T)() As T
        Return DirectCast(RuntimeHelpers.GetUninitializedObject(GetType(T)), T)
    End Function

    Private Shared Function Groups() As Object()
        Return {Uninitialized(Of LocalizeButtons)(), Uninitialized(Of LocalizeProgress)(), Uninitialized(Of LocalizeMessage)(), Uninitialized(Of LocalizeTitle)(),
                Uninitialized(Of LocalizeMenuItem)(), Uninitialized(Of LocalizeFileDialog)(), Uninitialized(Of LocalizeHeader)(), Uninitialized(Of LocalizeText)(),
                Uninitialized(Of LocalizeTooltip)(), Uninitialized(Of LocalizeValidation)()}
    End Function

    Private Shared Sub InCulture(name As String, action As Action)
        Dim previous = Thread.CurrentThread.CurrentUICulture
        ' Only the UI culture is switched, since that is the culture the resource lookup uses.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(name)
        Try
            action()
        Finally
            ' Restoring in Finally keeps a failed assertion from leaving the next culture or test
            ' in the wrong language.
            Thread.CurrentThread.CurrentUICulture = previous
        End Try
    End Sub

    <Fact>
    Public Sub EveryLocalizeText_HasValueInEachCulture_FromItsOwnSatellite()
        Dim manager = Global.Starter.Localization.Starter.Resources.PCDStarter.ResourceManager
        For Each name In Cultures
            ' With tryParents False the lookup does not fall back to a parent or neutral culture,
            ' so a non-null set means this culture has resources of its own.
            If name <> "de-DE" Then Assert.NotNull(manager.GetResourceSet(New CultureInfo(name), True, False))
            InCulture(name, Sub()
                                For Each g In Groups()
                                    ' Only String properties are checked; the message names
                                    ' culture, group and property, so a failure points to the
                                    ' missing text.
                                    For Each p In g.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(x) x.PropertyType Is GetType(String))
                                        Assert.False(String.IsNullOrWhiteSpace(CStr(p.GetValue(g))), $"{name} {g.GetType().Name}.{p.Name}")
                                    Next
                                Next
                            End Sub)
        Next
        ' Spot checks that switching the culture really changes the text and does not keep one
        ' fallback.
        InCulture("en-US", Sub() Assert.Equal("Close", Uninitialized(Of LocalizeButtons)().Close))
        InCulture("de-DE", Sub() Assert.Equal("Schließen", Uninitialized(Of LocalizeButtons)().Close))
    End Sub

    <Fact>
    Public Sub FileDialogFilters_HaveLabelPatternPairs_InEachCulture()
        For Each name In Cultures
            InCulture(name, Sub()
                                Dim texts As LocalizeFileDialog = Uninitialized(Of LocalizeFileDialog)()
                                ' The filters are built the same way the dialogs build them, so a
                                ' translation is tested in its real place.
                                Dim filters = {
                                    texts.Filter + " (*.verxml)|*.verxml" & "|" & (texts.AllFiles + " (*.*)|*.*"),
                                    $"{texts.FilterExecutable} (*.exe)|*.exe|{texts.FilterExecutableFiles} (*.exe)|*.exe",
                                    $"{texts.FilterShellCommandFile} (*.txt)|*.txt|{texts.FilterAllFiles} (*.*)|*.*"}
                                For Each built In filters
                                    ' A filter alternates label and pattern, for example "Text
                                    ' (*.txt)|*.txt|All (*.*)|*.*" splits into 4 parts. A "|"
                                    ' inside a translated label gives an odd count.
                                    Assert.True(built.Split("|"c).Length Mod 2 = 0, $"{name}: {built}")
                                Next
                            End Sub)
        Next
    End Sub

End Class
