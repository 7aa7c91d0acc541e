' Declares open and save file dialogs, each with optional WpfFiltros, returning the chosen file as
' a FileInfo.
Imports System.IO

Namespace IO
Public Interface IShowFileDialog
  Function ShowOpenFileDialog() As FileInfo

  Function ShowOpenFileDialog(filtros As WpfFiltros) As FileInfo

  Function ShowSaveFileDialog() As FileInfo

  Function ShowSaveFileDialog(filtros As WpfFiltros) As FileInfo
End Interface
End Namespace
