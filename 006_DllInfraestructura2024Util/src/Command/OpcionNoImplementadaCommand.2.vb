Imports System.Reflection
Imports System.Windows

Namespace Command

    ''' <summary>
    ''' Placeholder for menu options not yet built. No shortcut or interface text is set here,
    ''' unlike the edit commands.
    ''' </summary>
    Public NotInheritable Class OpcionNoImplementadaCommand : Inherits DelegateCommand
        Public Sub New()
            Me._executeAction = New Action(Of Object)(AddressOf Execute)
            Me._canExecuteAction = New Predicate(Of Object)(Function(param As Object) CanExecute(param))
            ' Resolves to "OpcionNoImplementadaCommand", the declaring type of this constructor.
            Me.ComandoNombre = MethodBase.GetCurrentMethod.DeclaringType.Name
            Me.ComandoDescripcion = "Opción No Implementada"
            Me.DispararEventosExecuterStartCompleted = False
        End Sub
        Private Shared Sub CmdExecute(parameter As Object)
            MessageBox.Show("Esta opción no está implementada", "Opción no implementada",
                                             MessageBoxButton.OK,
                                             MessageBoxImage.Information,
                                             MessageBoxResult.OK,
                                             MessageBoxOptions.RightAlign)
        End Sub

        Private Shared Function CmdCanExecute(Optional parameter As Object = Nothing) As Boolean
            Return True
        End Function

#Region "IDisposable Support"

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' The flag makes repeated Dispose calls return at once; the base receives True.
            If Not _disposedValue Then
                _disposedValue = True
                If disposing Then
                    ' Codigo que libera los recursos gestionados.
                End If

                ' 1. Llama a Dispose para todos los componentes del objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes de los objetos .
                ' Llama a dispose para todos los componentes haciendo en el objeto haciendo uso de campos @Suprimir y @Gestionados @ Ha de DISPARAR  Dispose()  para todas liberar componentes .

                ' 2. Llama a la clase base de la que hereda
                ' Libera los recursos no gestionados si lo hay.
                MyBase.Dispose(True)
            End If

        End Sub

#End Region

    End Class
End Namespace
