' Hosts a text box whose every text change asks the DataContext's suggestion provider for matches
' and shows them in SuggestionList. The control's own SearchOnComments value is pushed into the
' provider on each keystroke, so the provider's setting is overwritten before every search.
' IconSource, SelectedItem and ToolTipText are dependency properties; nothing in this file reads
' them.
Option Strict On
Option Explicit On

Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Interaction logic for SearchBoxControl.xaml
''' </summary>
Partial Public Class SearchBoxControl
  Inherits UserControl

  Public Shared ReadOnly IconSourceProperty As DependencyProperty =
   DependencyProperty.Register("IconSource", GetType(ImageSource),
   GetType(SearchBoxControl), New PropertyMetadata(Nothing))

  ''' <summary>
  ''' Two-way by default, so a plain binding on SelectedItem writes the user's choice back to the
  ''' source without Mode=TwoWay.
  ''' </summary>
  Public Shared ReadOnly SelectedItemProperty As DependencyProperty =
    DependencyProperty.Register("SelectedItem", GetType(Object), GetType(SearchBoxControl), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

  ''' <summary>
  ''' Defaults to False, so a provider whose own SearchOnComments defaults to True matches on ID
  ''' only once the first keystroke copies this value over.
  ''' </summary>
  Public Shared ReadOnly SearchOnCommentsProperty As DependencyProperty =
    DependencyProperty.Register("SearchOnComments", GetType(Boolean), GetType(SearchBoxControl), New PropertyMetadata(False))

  Public Shared ReadOnly ToolTipTextProperty As DependencyProperty =
      DependencyProperty.Register("ToolTipText", GetType(String), GetType(SearchBoxControl), New PropertyMetadata(Nothing))

  Public Sub New()
    InitializeComponent()
  End Sub

  Public Property IconSource As ImageSource
    Get
      Return DirectCast(GetValue(IconSourceProperty), ImageSource)
    End Get
    Set(value As ImageSource)
      SetValue(IconSourceProperty, value)
    End Set
  End Property

  Public Property SelectedItem As Object
    Get
      Return GetValue(SelectedItemProperty)
    End Get
    Set(value As Object)
      SetValue(SelectedItemProperty, value)
    End Set
  End Property

  Public Property SearchOnComments As Boolean
    Get
      Return CBool(GetValue(SearchOnCommentsProperty))
    End Get
    Set(Value As Boolean)
      SetValue(SearchOnCommentsProperty, Value)
    End Set
  End Property

  Public Property ToolTipText As String
    Get
      Return CStr(GetValue(ToolTipTextProperty))
    End Get
    Set(Value As String)
      SetValue(ToolTipTextProperty, Value)
    End Set
  End Property

  ''' <summary>
  ''' Lists the suggestions of the DataContext's ISuggestionProvider for the typed filter. A provider
  ''' with a SearchOnComments property (SearchProviderBase) gets this control's value first.
  ''' </summary>
  Private Sub FilterBox_TextChanged(sender As Object, e As TextChangedEventArgs)
    Dim provider = TryCast(DataContext, AutoCompleteTextBox.Editors.ISuggestionProvider)
    If provider Is Nothing Then Return
    ' Looked up by name through reflection, so any provider with a writable Boolean
    ' SearchOnComments property is updated. Providers without one are skipped by the
    ' null-conditional call.
    provider.GetType().GetProperty("SearchOnComments")?.SetValue(provider, SearchOnComments)
    ' The result can be Nothing, for example when a provider rejects a filter shorter than its
    ' minimum length, and that clears the list. The search runs synchronously on the UI thread.
    SuggestionList.ItemsSource = provider.GetSuggestions(FilterBox.Text)
  End Sub

End Class
