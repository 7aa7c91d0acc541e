Imports System.IO
Imports System.Windows.Controls


Namespace NomFic
    ''' <summary>
    ''' UnFicheroFI
    ''' Contiene el nombre completo de un fichero (ruta + nombre + extension) en un System.IO.FileInfo
    ''' Si metes en SetNombreCompletoFicheroString lo siguiente       C:\algo\algo\miarchivo.xml
    '''     Despues llamas a UnFicheroFI.FullName --> devuelve c:\algo\algo\miarchivo.xml
    ''' </summary>
    <Serializable()>
    Public Class UnFicheroFI
        Implements IEquatable(Of UnFicheroFI)
        Implements ICloneable
        Implements IDisposable

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''' DECLARACIONES PARA HACER ALGO USEFUL '''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '====================================
        '=====
        '=====  Datos  de Utilidad general
        '=====
        '====================================
        '---- Nombre Completo del Fichero
        '---- System.IO.FileInfo, viene a contener en 1 solo objeto
        '----     2 tipos de informacion
        '----         a) La ruta completa
        '----         b) El nombre-extension del fichero
        '----     Con este objeto ya no necesitas meter los 2 datos por separado
        '----     si no que en un solo objeto rellenas ambos datos.
        Public Event NombreFicheroChanged As EventHandler(Of EventArgs)
        Protected Sub OnNombreFicheroChanged(sender As Object, e As EventArgs)
            ' Raise the event
            RaiseEvent NombreFicheroChanged(sender, e)
        End Sub
        Protected Sub OnNombreFicheroChanged()
            ' Raise the event
            RaiseEvent NombreFicheroChanged(Me, New EventArgs())
        End Sub
        Private campoNombreFicheroFI As System.IO.FileInfo
        Public Property NombreFicheroFI As System.IO.FileInfo
            ' esta propiedad te lleva a una alternativa de string que es [SetNombreCompletoFicheroString]
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return Nothing
                End If
                Return campoNombreFicheroFI
            End Get
            Set(value As System.IO.FileInfo)
                ' Nothing to Nothing and a case-only difference are not changes. Setting a file,
                ' clearing it, or a different path raise NombreFicheroChanged exactly once.
                Dim huboCambios As Boolean = False
                '---- Caso 1 
                If campoNombreFicheroFI Is Nothing AndAlso value Is Nothing Then
                    huboCambios = False
                End If
                '---- Caso 2 
                If campoNombreFicheroFI Is Nothing AndAlso value IsNot Nothing Then
                    ' The stored FileInfo is always a new one built from value.FullName, never the
                    ' caller's instance, so the two objects are not shared.
                    campoNombreFicheroFI = New FileInfo(value.FullName)
                    huboCambios = True
                End If
                '---- Caso 3 
                If campoNombreFicheroFI IsNot Nothing AndAlso value Is Nothing Then
                    huboCambios = True
                    campoNombreFicheroFI = Nothing
                End If
                '---- Caso 4
                If campoNombreFicheroFI IsNot Nothing AndAlso value IsNot Nothing Then
                    ' Paths differing only in letter case count as the same file. For example,
                    ' c:\a\X.XML replacing C:\A\x.xml keeps the old instance and raises no event.
                    Dim huboCambiosCaso4 As Boolean = False
                    '----   comprobacion de las 2 cadenas sin distinguir mayusculas y minusculas
                    huboCambiosCaso4 = Not String.Equals(campoNombreFicheroFI.FullName, value.FullName, StringComparison.CurrentCultureIgnoreCase)
                    If huboCambiosCaso4 Then
                        campoNombreFicheroFI = New FileInfo(value.FullName)
                        huboCambios = True
                    End If
                End If
                ' The event fires after the field is updated, so handlers reading FullName see the
                ' new path.
                If huboCambios Then
                    OnNombreFicheroChanged()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Returns an empty string, never Nothing, when no file is held.
        ''' </summary>
        ReadOnly Property FullName As String
            Get
                If campoNombreFicheroFI Is Nothing Then
                    Return String.Empty
                End If
                Return campoNombreFicheroFI.FullName
            End Get
        End Property
        WriteOnly Property SetNombreCompletoFicheroString As String
            '---- Para escribir el nombre completo del fichero
            '---- del tiron en un solo string
            '-----S Ejemplo:   C:\Archi\Archivos\miarchivo.xml
            Set(value As String)
                ' A blank or whitespace string clears the file through the property, so
                ' NombreFicheroFI is Nothing afterwards and the event is raised if a file was
                ' held.
                If String.IsNullOrWhiteSpace(value) Then
                    NombreFicheroFI = Nothing
                Else
                    '----   Antes de intentar meter el nombre completo,
                    '----   te aplico la validacion de nombre de fichero propuesto
                    Dim miResultado As New ValidationResult(True, "Sin problemas")
                    ' Validation runs on the raw string before any FileInfo is built. A failure
                    ' throws a plain Exception whose message starts with the text
                    ' ArgumentException; it is not an ArgumentException type.
                    Using miValidacion As New UnFicheroFileInfoValidationRule
                        '---- hago una validacion unica de esa aplicacion
                        miResultado = miValidacion.Validate(value, Globalization.CultureInfo.CurrentCulture)
                    End Using
                    If miResultado.IsValid = False Then
                        '----   Significa que hubo algun problemilla asi que no paso la validacion
                        Dim customMsg As String
                        Using customMsgWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                            '---- No valio para asignar a la propiedad
                            customMsgWriter.WriteLine("ArgumentException")
                            customMsgWriter.WriteLine("La cadena con el nombre completo del fichero (ruta + nombre + extension) no tiene un formato correcto")
                            customMsgWriter.WriteLine(miResultado.ErrorContent.ToString())
                            customMsgWriter.WriteLine("Nombre completo del fichero:")
                            customMsgWriter.WriteLine(" [{0}] ", value)
                            customMsgWriter.Flush()
                            customMsg = customMsgWriter.ToString
                        End Using
                        Throw New Exception(customMsg)
                    End If
                    '---- si llegas aqui, significa que la cadena si es validad 
                    '----     y pasa el criterio de validacion
                    Try
                        ' This branch writes the field directly instead of going through
                        ' NombreFicheroFI, so a non-empty string never raises
                        ' NombreFicheroChanged. Only the blank case above can raise it.
                        campoNombreFicheroFI = New System.IO.FileInfo(value)
                    Catch ex As Exception
                        Dim customMsg As String
                        Using customMsgWriter As New StringWriter(Globalization.CultureInfo.CurrentCulture)
                            '---- No valio para asignar a la propiedad
                            customMsgWriter.WriteLine("ArgumentException")
                            customMsgWriter.WriteLine("El nombre de fichero no tiene un formato correcto")
                            customMsgWriter.WriteLine(ex.Message)
                            customMsgWriter.WriteLine("Nombre completo del fichero:")
                            customMsgWriter.WriteLine(" [{0}] ", value)
                            customMsgWriter.Flush()
                            customMsg = customMsgWriter.ToString
                        End Using
                        ' The FileInfo constructor can still reject a string that passed
                        ' validation. The original error is kept as InnerException.
                        Throw New Exception(customMsg, ex)
                    End Try
                End If
            End Set
        End Property

#Region "Creacion de la clase"
        ''' <summary>
        ''' Every instance built through here starts with a not-run, invalid validation result, so
        ''' IsValid is False until Validate is called.
        ''' </summary>
        Protected Sub New()
            Reset()
        End Sub
        Public Sub New(paramNombreFicheroFileInfo As System.IO.FileInfo)
            ' The protected constructor runs first so the validation result exists before the file
            ' is assigned.
            Me.New()
            NombreFicheroFI = paramNombreFicheroFileInfo
        End Sub
#End Region

#Region "Funciones compartidas (Metodos Shared) para crear objetos"
        Public Shared Function CreateNew() As UnFicheroFI
            Return New UnFicheroFI()
        End Function

        Public Shared Function Create(paramNombreFicheroFileInfo As System.IO.FileInfo) As UnFicheroFI
            Dim resultado = CreateNew()
            resultado.NombreFicheroFI = paramNombreFicheroFileInfo
            Return resultado
        End Function

        Public Shared Function Empty() As UnFicheroFI
            ' esta funcion es un alias de la principal [CreateNew]
            ' lo usamos para el BindingSource
            Return CreateNew()
        End Function
#End Region

#Region "Otras funciones del framework que me interesan a mi"
        Public Sub Reset()
            ' Nothing is turned into an invalid "not executed" result by SetResultadoValidacion;
            ' it is not stored as Nothing.
            SetResultadoValidacion = Nothing
            ' Clearing through the property raises NombreFicheroChanged only when a file was held.
            If NombreFicheroFI IsNot Nothing Then
                NombreFicheroFI = Nothing
            End If
        End Sub


        ''' <summary>
        ''' True exactly when no file is held.
        ''' </summary>
        Public Function IsNothing() As Boolean
            If campoNombreFicheroFI Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Function
#End Region

    End Class

#Region "Funciones que me interesan de la validacion"
    Partial Public Class UnFicheroFI

        '½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½
        ' ½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½½
        '  ½¾                                                         ½¾½
        '  ½¾      VALIDACION DEL NOMBRE DE FICHERO                   ½¾½
        ' ½¾½                                                         ½¾½
        '½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½¾½

        Public ReadOnly Property ResultadoValidacion As ValidationResult
        ''' <summary>
        ''' This always stores a fresh ValidationResult, so two objects never share one. Nothing
        ''' becomes IsValid False with a "not executed" message.
        ''' </summary>
        Protected Friend WriteOnly Property SetResultadoValidacion As ValidationResult
            Set(value As ValidationResult)
                If value Is Nothing Then
                    _ResultadoValidacion = New ValidationResult(False, "Proceso [Validate] de la clase [UnFicheroFI] no ha sido ejecutado")
                Else
                    _ResultadoValidacion = New ValidationResult(value.IsValid, value.ErrorContent)
                End If
            End Set
        End Property

        Public Function Validate() As ValidationResult
            Using miValidate As New UnFicheroFileInfoValidationRule
                ' The rule receives this object, not a path string as in
                ' SetNombreCompletoFicheroString.
                SetResultadoValidacion = miValidate.Validate(Me, Globalization.CultureInfo.CurrentCulture)
            End Using
            Return ResultadoValidacion
        End Function
        Public ReadOnly Property IsValid As Boolean
            Get
                ' ResultadoValidacion becomes Nothing after Dispose, and IsValid then reports
                ' False.
                If ResultadoValidacion Is Nothing Then
                    Return False
                End If
                Return ResultadoValidacion.IsValid
            End Get
        End Property

    End Class
#End Region


#Region "Funciones para clonar este objeto"
    Partial Public Class UnFicheroFI

#Region "Copia de objeto   (constructor)"
        ''' <summary>
        ''' objNuevo must not be Nothing. Reset is not run here, but both fields are copied from
        ''' objNuevo. Event handlers are not copied.
        ''' </summary>
        Public Sub New(objNuevo As UnFicheroFI)
            Me.NombreFicheroFI = objNuevo.NombreFicheroFI
            Me.SetResultadoValidacion = objNuevo.ResultadoValidacion
        End Sub
#End Region

#Region "Clonar este objeto  ___ es lo mismo que copiar el objeto"
        Public Overloads Function Clone() As UnFicheroFI
            ' The copy gets its own FileInfo and ValidationResult through the setters and starts
            ' with no event handlers.
            Dim resultado = CreateNew()
            resultado.NombreFicheroFI = NombreFicheroFI
            resultado.SetResultadoValidacion = ResultadoValidacion
            Return resultado
        End Function
        ''' <summary>
        ''' Copia superficial del objeto, usando directamente
        ''' MemberwiseClone que esta en el objeto padre.
        '''      Usare MemberwiseClone cuando trabage con muchos datos
        '''      Usare Clone cuando trabaje con pocos
        ''' </summary>
        Public Shadows Function MemberwiseClone() As Object
            ' This is a shallow copy: the FileInfo, the ValidationResult and the event's handler
            ' list stay shared with the original.
            Return MyBase.MemberwiseClone()
        End Function
        Protected Function ClonaMe() As Object Implements ICloneable.Clone
            '---- lo escribo yo para implementar la interface ICloneable
            Return Clone()
        End Function
#End Region


#Region "funciones relacionadas con igualdad y desigualdad"
        '----------------------------------------------------------------- funcion compartida de igualdad
        Public Overloads Shared Function Equals(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean
            ' Nothing equals Nothing, and two instances with no file are equal. Otherwise FullName
            ' is compared ignoring case under the current culture. Any exception gives False.
            Dim resultado As Boolean
            Try
                '----   caso1 ambos son nothing
                If item1 Is Nothing AndAlso item2 Is Nothing Then
                    resultado = True
                    Exit Try
                End If
                '----   caso2 SOLO1 es nothing
                If item1 Is Nothing AndAlso item2 IsNot Nothing Then
                    resultado = False
                    Exit Try
                End If
                '----   caso3 SOLO2 es nothing
                If item1 IsNot Nothing AndAlso item2 Is Nothing Then
                    resultado = False
                    Exit Try
                End If

                '----   caso 4  ambos ficheros son nothing
                If item1.NombreFicheroFI Is Nothing AndAlso item2.NombreFicheroFI Is Nothing Then
                    resultado = True
                    Exit Try
                End If
                '----   caso 4b SOLO el fichero 1 es nothing
                If item1.NombreFicheroFI Is Nothing AndAlso item2.NombreFicheroFI IsNot Nothing Then
                    resultado = False
                    Exit Try
                End If
                '----   caso 4c SOLO el fichero 2 es nothing
                If item1.NombreFicheroFI IsNot Nothing AndAlso item2.NombreFicheroFI Is Nothing Then
                    resultado = False
                    Exit Try
                End If

                '----   caso 5  -- comparacion de todos los valores que si tienen datos
                resultado = String.Equals(item1.NombreFicheroFI.FullName, item2.NombreFicheroFI.FullName, StringComparison.CurrentCultureIgnoreCase)

            Catch ex As Exception
                resultado = False
            End Try

            Return resultado
        End Function

        '----------------------------------------------------------------- codigo hash coherente con la igualdad
        Public Overrides Function GetHashCode() As Integer
            If Me.NombreFicheroFI Is Nothing Then
                Return 0
            End If
            ' This uses the same comparer as Equals, so equal objects get the same hash. The hash
            ' follows NombreFicheroFI, so an instance must not be given a new file while it is a
            ' key in a hash set or dictionary.
            Return StringComparer.CurrentCultureIgnoreCase.GetHashCode(Me.NombreFicheroFI.FullName)
        End Function

        '----------------------------------------------------------------- metodo de instancia de igualdad de objeto
        Public Overloads Overrides Function Equals(obj As Object) As Boolean
            '---- Lo primero es asegurarte que ambos son del mismo tipo
            If obj Is Nothing OrElse obj.GetType IsNot GetType(UnFicheroFI) Then
                ' Only an object whose runtime type is exactly UnFicheroFI can match. A
                ' UtilFichero passed as Object gives False.
                Return False
            Else
                If obj.GetType Is GetType(UnFicheroFI) Then
                    Dim objeto2 As UnFicheroFI = CType(obj, UnFicheroFI)
                    Return Equals(Me, objeto2)
                Else
                    Return False
                End If
            End If

        End Function
        '----------------------------------------------------------------- metodo de instancia de igualdad implementando IEquatable de misma clase (tipado)
        Public Overloads Function Equals(other As UnFicheroFI) As Boolean Implements IEquatable(Of UnFicheroFI).Equals
            Return Equals(Me, other)
        End Function


        '----------------------------------------------------------------- operador de igualdad
        Public Overloads Shared Operator =(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean
            ' This goes through the shared Equals, so comparing with Nothing on either side does
            ' not throw.
            Return Equals(item1, item2)
        End Operator

        '----------------------------------------------------------------- operador de desigualdad 
        Public Overloads Shared Operator <>(item1 As UnFicheroFI, item2 As UnFicheroFI) As Boolean
            Return Not Equals(item1, item2)
        End Operator

#End Region

    End Class
#End Region

#Region "Funciones heredadas de Idisposable"

    Partial Public Class UnFicheroFI

        Private campoDisposedValue As Boolean
        ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property

        ' el IDisponse lo que hace es "liberar de memoria" los datos
        ' para ayudar al recolector de basura de .NET
        ' para asi tengamos mejor rendimiento en tiempos de ejecuccionn
        Protected Overridable Sub Dispose(paramQuienMeLLama As Boolean)
            ' A second call does nothing.
            If Not Me.campoDisposedValue Then
                If paramQuienMeLLama Then
                    '---- Pon aqui el codigo para liberar recursos

                    'libero memoria del objeto FileInfo que almaceno
                    Me.campoDisposedValue = True
                    ' Fields are cleared directly, so no NombreFicheroChanged is raised.
                    ' Afterwards FullName is empty, IsNothing is True and IsValid is False.
                    If Not Me.campoNombreFicheroFI Is Nothing Then
                        Me.campoNombreFicheroFI = Nothing
                    End If

                    '----  libero datos del validador ____ para implementar Dispose()
                    If Me.ResultadoValidacion IsNot Nothing Then
                        Me._ResultadoValidacion = Nothing
                    End If
                End If
            End If
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' no cambies este código. Ponga el código de limpieza 
            ' en el Dispose(paramQuienMeLLama As Boolean) arriba.
            Dispose(True)
            ' decimos al recolector de basuras que NO LLAME 
            ' al finalizador de esta clase,
            ' porque el objeto ya ha sido liberado de memoria con el metodo Dispose()
            GC.SuppressFinalize(Me)
        End Sub

    End Class

#End Region
End Namespace
