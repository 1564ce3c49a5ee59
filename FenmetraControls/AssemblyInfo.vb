' Written for this project from its callers: the maker's FenmetraControls library can't be had.
Imports System.Windows

<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
