' Written for this project from its callers: the maker's MoluControls library can't be had.
Imports System.Windows

<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
