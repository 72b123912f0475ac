Imports System.Windows

' Generic.xaml (Themes/Generic.xaml) of this assembly holds the SimplePropertyGrid style.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
