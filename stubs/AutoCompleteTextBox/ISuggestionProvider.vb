' Stand-in for the interface of the NuGet package "AutoCompleteTextBox", which the package
' registry does not serve. Only the member that this project calls is declared. Compiled into
' Common.WpfCustomControlLib; the Global namespace keeps the package's own full name.
Namespace Global.AutoCompleteTextBox.Editors

    ''' <summary>
    ''' Gives the suggestions an auto-complete box lists for the text typed so far.
    ''' </summary>
    Public Interface ISuggestionProvider
        Function GetSuggestions(filter As String) As IEnumerable
    End Interface

End Namespace
