Imports System.Windows

' VuMeter and VolumeFader take their default styles from Themes/Generic.xaml in this assembly.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
