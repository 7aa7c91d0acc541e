Option Explicit On
Option Infer On
Option Strict On

Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Controls
Imports Dll_Infraestructura2024.Util.IO.Varios
Imports Dll_Infraestructura2024.Util.NomFic.ValidationRule

Namespace NomFic

    ''' <summary>
    ''' Clase que se utiliza para manipular ficheros y realizar operaciones 
    ''' sencillas con directorios.    
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' 
    ''' PRINCIPIOS PARA DESARROLLAR est clase NombreDeFichero2020<br/>
    ''' Definición de fichero con un nombre formado por<br/>
    '''  una ruta + un nombre + . (punto) + extensión<br/>
    ''' 
    ''' A veces la ruta es fichero.dat, en otras ocasiones tambien se
    ''' da la ruta c:\_desarrollo\_subidas\fichero.dat <br/>
    ''' 
    ''' Las propiedades basicas son<br/>
    ''' A veces "Ruta + nombre" se usa para referirse a un fichero concreto, 
    ''' en un directorio definido.
    ''' Ruta = C:\DIR1\ 
    ''' Nombre = Fichero
    ''' Extension = .pdf <br/>
    ''' 
    ''' Nombre completo del fichero: 
    ''' C:\DIR1\Fichero.pdf<br/>
    ''' 
    ''' </remarks>
    ''' 
    <Serializable()>
    Public Class NombreDeFichero2020
        Implements INotifyPropertyChanging
        Implements INotifyPropertyChanged
        Implements IEquatable(Of NombreDeFichero2020)
        Implements ICloneable
        Implements IDisposable

        ' ---------------------------------------------------------------------
        ' Control de cambios mediante eventos de la propia clase
        ''' <summary> - Control de cambios,
        ''' Se declara event NombreFicheroChanged que dispara a un EventHandler 
        '''Se necesita un tipo Handles a EventHandler para esta nueva clase </summary>
        <NonSerialized()>
        Public Event NombreFicheroChanged As EventHandler(Of EventArgs)

        ''' <summary>
        ''' Lanza el evento de aviso, que algo ha cambiado en el interior de nombre de fichero
        ''' En cualquier parte interna de la clase donde se modifique un objeto
        ''' llamar a esta función
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Protected Sub OnNombreFicheroChanged(sender As Object, e As EventArgs)

            ' Lets a derived class forward another sender or EventArgs; the overload below always
            ' sends Me.
            RaiseEvent NombreFicheroChanged(sender, e)

        End Sub

        ''' <summary>
        ''' Lanza el evento de aviso, que algo ha cambiado en el interior de nombre de fichero
        ''' En cualquier parte interna de la clase donde se modifique un objeto
        ''' llamar a esta función
        ''' </summary>
        ''' 
        Protected Sub OnNombreFicheroChanged()

            RaiseEvent NombreFicheroChanged(Me, New EventArgs)

        End Sub

        ''' <summary> - Control de cambios.Se declara event PropertyChanged que dispara a PropertyChangedEventHandler
        ''' Cuando se hace un cambio sobre el valor de una propiedad de la clase padre
        ''' este evento es diparado y permite controlar cuando y como cambian los valores<br/>
        ''' Se necesita un tipo Handles a PropertyChangedEventHandler para esta nueva clase 
        ''' </summary>
        <NonSerialized()>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Lanza el evento de aviso a PropertyChanged, que cambiado
        ''' alguna variable
        ''' </summary>
        ''' <param name="e">
        '''   e.PropertyName es una STRING con el nombre de la variable modificada.
        '''   e.PropertyName es muy útil para saber que variable ha cambiado
        '''                  en la clase padre</param>
        Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)

            ' Nothing is rejected with ArgumentException. A blank PropertyName inside e is dropped
            ' silently by the string overload.
            If e Is Nothing Then
                Throw New ArgumentException("[OnPropertyChanged] No se admiten valores Nothing")

            Else

                OnPropertyChanged(e.PropertyName)
            End If
        End Sub


        ''' <summary>
        ''' Lanza el evento de aviso a PropertyChanged, que cambiado
        ''' alguna variable
        ''' </summary>
        ''' <param name="nombreDeLaPropiedadChanged">
        '''   "nombreDeLaPropiedadChanged" es una STRING con el nombre de la variable modificada.
        '''   "nombreDeLaPropiedadChanged"* es muy útil para saber que variable ha cambiado
        '''                  en la clase padre</param>
        Protected Sub OnPropertyChanged(<CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanged As String = Nothing)
            ' Blank names are dropped, so no event with an empty name is raised from here. WPF
            ' reads such an event as "all properties changed".
            If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanged) Then
                Exit Sub
            End If

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(nombreDeLaPropiedadChanged))
        End Sub

        ''' <summary> - Control de cambios.Se declara event PropertyChanging que dispara a PropertyChangingEventHandler
        ''' antes de que cambie el valor de una propiedad de la clase
        ''' </summary>
        <NonSerialized()>
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

        ''' <summary>
        ''' Lanza el evento antes de iniciar el cambio de PropertyChanging, 
        '''  indicando que una variable esta PENDIENTE de cambiar
        ''' </summary>
        ''' <param name="e">
        '''   e.PropertyName es una STRING con el nombre de la variable modificada.
        '''   e.PropertyName es muy útil para saber que variable ha cambiado
        '''                  en la clase padre</param>
        Protected Sub OnPropertyChanging(e As PropertyChangingEventArgs)

            If e Is Nothing Then
                Throw New ArgumentException("[OnPropertyChanged] No se admiten valores Nothing")

            Else

                OnPropertyChanging(e.PropertyName)
            End If
        End Sub

        ''' <summary>
        ''' Lanza el evento antes de iniciar el cambio de PropertyChanging, 
        '''  indicando que una variable esta PENDIENTE de cambiar
        ''' </summary>
        ''' <param name="nombreDeLaPropiedadChanging">
        '''   nombreDeLaPropiedadChanging" es una STRING con el nombre de la variable modificada.
        '''    "nombreDeLaPropiedadChanging" es muy útil para saber que variable ha cambiado
        '''                  en la clase padre</param>
        Protected Sub OnPropertyChanging(<CallerMemberName()> Optional ByVal nombreDeLaPropiedadChanging As String = Nothing)
            ' The same rule as for PropertyChanged: blank names raise nothing.
            If String.IsNullOrWhiteSpace(nombreDeLaPropiedadChanging) Then
                Exit Sub
            End If

            RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(nombreDeLaPropiedadChanging))
        End Sub

        ' --- FIN - Control de cambios ----------------------------------------

        ''' <summary>
        ''' Objeto interno que maneja la clase para realizar manipulaciones, 
        ''' y control del nombreDeFichero interno.
        ''' </summary>
        Dim campoNombreFicheroFileInfo As FileInfo = Nothing

        ''' <summary>
        ''' Propiedad pública FileInfo del objeto - se hace una copia de la pasada
        ''' si lo que recibe en NOTHING, se borra cualquier contenido previo
        ''' </summary>
        ''' <remarks>
        ''' Las dos propiedades NombreFicheroFileInfo y NombreCompletoString son equivalentes.
        ''' El programador puede elegir una, una u otra, eso no importa. 
        ''' </remarks>
        Public Property NombreFicheroFileInfo As FileInfo
            Get
                ' The internal instance is returned, not a copy; only the setter copies.
                Return campoNombreFicheroFileInfo
            End Get

            Set(value As FileInfo)
                ' The comparison ignores case. Assigning a path that differs only in letter case
                ' keeps the current FileInfo, with its old casing, and raises no events. Assigning
                ' Nothing over Nothing is also a silent no-op, which keeps the constructors quiet.
                If FileInfoEquals(campoNombreFicheroFileInfo, value) Then
                    Exit Property
                End If

                ' Raised before the field changes. CallerMemberName supplies
                ' "NombreFicheroFileInfo" as the property name.
                OnPropertyChanging()

                If value Is Nothing Then
                    campoNombreFicheroFileInfo = Nothing
                Else
                    ' A new FileInfo is built from FullName so this object never shares the
                    ' caller's instance. The Refresh done in Exists then updates only this copy.
                    campoNombreFicheroFileInfo = New FileInfo(value.FullName)

                End If

                ' Only "NombreFicheroFileInfo" is announced. FullName, Name, Extension and Ruta
                ' are derived from it and get no notification of their own. NombreFicheroChanged
                ' is raised after PropertyChanged, so its handlers already see the new value.
                OnPropertyChanged()
                OnNombreFicheroChanged()


            End Set
        End Property


        ''' <summary> 
        ''' Nombre del fichero de copia de seguridad.<br/>
        ''' A partir del nombre completo del fichero<br/>
        '''  ej: c:\documentos\elfichero.docx<br/>
        ''' se obtiene el mismo nombre cambiando la extensión por .bak<br/>
        '''  ej: c:\documentos\elfichero.bak<br/>
        ''' </summary>
        Public ReadOnly Property NombreFicheroBackFileInfo As FileInfo
            Get

                ' This goes through the class's ChangeExtension, which replaces only the last
                ' extension and adds the dot. "c:\documentos\elfichero.docx" gives
                ' "c:\documentos\elfichero.bak", and "datos.tar.gz" gives "datos.tar.bak". The
                ' name is rebuilt on every read, so it always follows the current file name. A
                ' name is required: with none, FileInfo receives an empty path and throws.
                Dim ficheroBack As String = ChangeExtension(NombreCompletoFicheroString, "bak")

                Return New FileInfo(ficheroBack)

            End Get
        End Property
        ''' <summary>
        ''' Propiedad "Nombre completo del fichero, con almacenamiento interno gestionado"<br/>
        ''' Internamente, la clase cuenta con FileInfo, y esa clase ya fue definida
        ''' </summary>
        ''' <remarks>
        ''' Las dos propiedades NombreFicheroFileInfo y NombreCompletoString son equivalentes.
        ''' El programador puede elegir una, una u otra, eso no importa. 
        ''' </remarks>
        Public Property NombreCompletoFicheroString As String
            Get

                'para evitar errores se comprueba si el valor es NULO
                If Me.NombreFicheroFileInfo Is Nothing Then
                    ' An empty object reads as "", never Nothing.
                    Return String.Empty
                Else
                    Return Me.NombreFicheroFileInfo.FullName
                End If

            End Get
            Set(ByVal value As String)

                'para evitar errores se comprubeba si el valor recibido dice no contener información válida
                If String.IsNullOrWhiteSpace(value) Then
                    ' A blank value is ignored: the previous name stays and no exception is
                    ' raised. Reset is the way to clear the name.
                    Exit Property
                End If


                ' Se revisa si hay caracteres raros en la definición de nombre
                Dim _validationResult As ValidationResult = New ValidationResult(True, Nothing)

                ' The rule is disposed as soon as Validate returns; only its ValidationResult is
                ' kept.
                Using campoValidacion As StringCadenaNombreCompletoFicheroValidationRule =
                    New StringCadenaNombreCompletoFicheroValidationRule()

                    _validationResult =
                        campoValidacion.Validate(value, CultureInfo.CurrentCulture)

                End Using

                If _validationResult.IsValid = False Then

                    Dim _errorEncontrado As String

                    ' Fabricar mensaje de error
                    Using ms As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        ms.WriteLine("ArgumentException")
                        ms.WriteLine("El nombre de fichero no tiene un formato correcto")
                        ms.WriteLine(_validationResult.ErrorContent.ToString())
                        ms.WriteLine("Nombre completo del fichero:")
                        ms.WriteLine(" [{0}] ", value)

                        ms.Flush()
                        _errorEncontrado = ms.ToString()

                    End Using

                    ' Validation failures are thrown before any state is touched, so the previous
                    ' name survives an invalid assignment.
                    Throw New NombreDeFichero2020Exception(value, _errorEncontrado, Nothing)

                End If

                ' NombreFicheroFileInfo's setter and its change events both run inside this Try.
                ' An exception thrown by a subscriber's handler is therefore also caught here and
                ' reported as a name-format error, with the original kept as InnerException.
                Try
                    ' Si es un valor conocido, se pasa a fileinfo el valor informado
                    ' Si el formato del nombre del fichero no es correcto, se lanza error
                    Me.NombreFicheroFileInfo = New FileInfo(value)

                Catch ex As Exception

                    Dim _errorEncontrado As String

                    ' Fabricar mensaje de error
                    Using msError As StringWriter = New StringWriter(CultureInfo.CurrentCulture)
                        msError.WriteLine("ArgumentException")
                        msError.WriteLine("El nombre de fichero no tiene un formato correcto")
                        msError.WriteLine(ex.Message)
                        msError.WriteLine("Nombre completo del fichero:")
                        msError.WriteLine(" [{0}] ", value)

                        msError.Flush()
                        _errorEncontrado = msError.ToString()

                    End Using

                    Throw New NombreDeFichero2020Exception(value, _errorEncontrado, ex)

                End Try


            End Set
        End Property

        ''' <summary>
        ''' Nombre complo. Propiedad usada para asignar el valor a la propiedad
        ''' desde un XAML, o cualquier otro valor interno de la clase 
        ''' </summary>
        Public Property FullName As String
            Get
                ' An alias for binding from XAML. Reads and writes follow
                ' NombreCompletoFicheroString's rules.
                Return NombreCompletoFicheroString

            End Get
            Set(value As String)
                NombreCompletoFicheroString = value

            End Set
        End Property


        ''' <summary>
        ''' Nombre del fichero en modo lectura, informa sobre el contenido del
        ''' objeto y no tiene valor SET
        ''' La idea es GET "Nombre y extensión de un fichero". Sin rutas, sin c: ....
        ''' Lo podemos ver como un nombre relativo a una ruta dada.
        ''' </summary>
        Public ReadOnly Property Name As String
            ' xx.yyy

            Get
                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else
                    ' "C:\DIR1\Fichero.pdf" gives "Fichero.pdf".
                    Return NombreFicheroFileInfo.Name
                End If


            End Get
        End Property

        Public ReadOnly Property GetSoloNombreMasExtension As String
            ' xx.yyy

            Get

                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else
                    Return NombreFicheroFileInfo.Name
                End If


            End Get
        End Property


        ''' <summary>
        ''' Nombre del fichero en modo lectura, informa sobre el contenido del
        ''' objeto y no tiene valor SET
        ''' La idea es GET "Nombre **sin extension** de un fichero". Sin rutas, sin c: ....
        ''' Lo podemos ver como un nombre relativo a una ruta dava
        ''' </summary>
        Public ReadOnly Property GetFileNameWithoutExtension As String
            Get
                ' xx
                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else


                    ' "C:\DIR1\Fichero.pdf" gives "Fichero". Only the last extension is removed,
                    ' so "datos.tar.gz" gives "datos.tar".
                    Return System.IO.Path.GetFileNameWithoutExtension(NombreFicheroFileInfo.FullName)
                End If


            End Get
        End Property

        ''' <summary>
        ''' Nombre del fichero en modo lectura, informa sobre el contenido del
        ''' objeto y no tiene valor SET
        ''' La idea es GET "Nombre **sin extension** de un fichero". 
        ''' Sin rutas, sin c: ..., sin extensiones, 
        ''' Lo podemos ver como un nombre relativo a una ruta dava
        ''' </summary>
        Public ReadOnly Property GetNombreSinExtension As String
            Get
                ' xx
                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else


                    Return System.IO.Path.GetFileNameWithoutExtension(NombreFicheroFileInfo.FullName)
                End If


            End Get
        End Property

        ''' <summary>
        ''' Propiedad de Solo lectura
        ''' Solo GETTER
        ''' </summary>
        ''' 
        Public ReadOnly Property Extension As String
            Get

                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else
                    ' FileInfo.Extension keeps the dot, as in ".pdf", and is "" when the name has
                    ' none.
                    Return NombreFicheroFileInfo.Extension
                End If


            End Get

        End Property

        Public ReadOnly Property ExtensionSinPunto As String
            ' .json => json

            Get
                Dim laExtension As String = Me.Extension()
                ' ".json" gives "json"; only one leading dot is removed.
                laExtension = laExtension.Trim

                If laExtension.Length > 0 Then

                    If laExtension.StartsWith("."c) Then
                        laExtension = laExtension.Remove(0, 1)
                    End If

                End If


                Return laExtension

            End Get
        End Property


        ''' <summary>
        ''' Ruta de instalación sin fichero con backslaash al final.
        ''' c:\windows\fuentes\
        ''' </summary>
        Public ReadOnly Property Ruta As String
            Get

                If NombreFicheroFileInfo Is Nothing Then
                    Return String.Empty
                Else

                    Dim directorio As String =
                        NombreFicheroFileInfo.DirectoryName

                    directorio = directorio.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
                    directorio = directorio.Trim
                    ' DirectoryName has no trailing separator except at a root.
                    ' "C:\DIR1\Fichero.pdf" gives "C:\DIR1\", and "C:\Fichero.pdf" gives "C:\"
                    ' without a doubled backslash.
                    If Not directorio.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                        directorio = directorio & System.IO.Path.DirectorySeparatorChar
                    End If

                    Return directorio
                End If


            End Get
        End Property

        ''' <summary> Exists informa del estado del fichero en el disco.
        ''' </summary>
        ''' <returns>
        '''Sin FILEINFO declarado en todo caso, devuelve FALSE
        '''Con FILEINFO declarado, y fichero NO existe en disco, devuelve FALSE
        ''' Con FILEINFO declarado, y fichero SI existe en disco, devuelve TRUE
        ''' </returns>
        Public ReadOnly Property Exists As Boolean
            Get
                If NombreFicheroFileInfo Is Nothing Then
                    Return False
                Else

                    ' FileInfo caches file state from its first query. Refresh makes each read of
                    ' Exists reflect the disk at that moment, at the cost of one file-system call.
                    NombreFicheroFileInfo.Refresh()
                    Return NombreFicheroFileInfo.Exists

                End If

            End Get
        End Property

        ''' <summary>
        ''' fichero .Length devuelve una propiedad long con el tamaño del fichero en disco
        ''' </summary>
        Public ReadOnly Property Length As Long
            Get


                If NombreFicheroFileInfo Is Nothing Then
                    Return CLng(0)
                Else

                    ' Not refreshed here, so the value comes from FileInfo's cached state, last
                    ' renewed by Exists or on first access. FileInfo.Length throws
                    ' FileNotFoundException when the file does not exist.
                    Return NombreFicheroFileInfo.Length

                End If

            End Get
        End Property


        ''' <summary>
        ''' Incializa las propiedades de la clase a estado VACIO
        ''' </summary>
        ''' 
        Protected Sub New()
            'Contructor basico. Sin workflow, sin validaciones
            ' Limpiando valores del objeto

            Me.campoNombreFicheroFileInfo = Nothing
            ' The field is already Nothing, so Reset's assignment matches it and no events are
            ' raised during construction.
            Me.Reset()

        End Sub

        ''' <summary> 
        ''' Crea un objeto VACIO 
        ''' </summary>
        ''' <returns>Un nuevo objeto NombreDeFichero2020</returns>
        Public Shared Function CreateNew() As NombreDeFichero2020

            ' The parameterless constructor is Protected, so CreateNew and Empty are the public
            ' ways to get an empty object.
            Return New NombreDeFichero2020

        End Function


        ''' <summary> 
        ''' Crea un objeto con string enviado
        ''' campo.GetType = NombreDeFichero2020
        ''' </summary>
        ''' <returns>Un nuevo objeto NombreDeFichero2020</returns>
        Public Shared Function Create(ByVal paramNombreFicheroString As String) As NombreDeFichero2020

            ' The value goes to the setter as it is: blank input leaves the object empty, and
            ' invalid input throws NombreDeFichero2020Exception.
            Dim campo As New NombreDeFichero2020 With {
                .NombreCompletoFicheroString = paramNombreFicheroString
            }

            Return campo

        End Function


        ''' <summary>
        ''' Constructor usando una string que informa de un OBJETO
        ''' </summary>
        ''' <param name="paramNombreFicheroString"></param>
        ''' 
        Public Sub New(ByVal paramNombreFicheroString As String)
            'Contructor basico. Sin workflow, sin validaciones
            ' Limpiando valores del objeto

            ' Llamar al constructor por defecto para inicializar las propiedades
            Me.New()

            ' Si el nombre del fichero viene informado, se utiliza la variable PUBLICA del mismo
            If Not String.IsNullOrWhiteSpace(paramNombreFicheroString) Then
                ' Blank input gives an empty object without an exception. The widening conversion
                ' from String relies on this and can still throw for an invalid name.
                Me.NombreCompletoFicheroString = paramNombreFicheroString
            End If

        End Sub


        ''' <summary>
        ''' Constructor de la clase con las rutas trozadas en los partes de una carpeta
        ''' </summary>
        ''' <param name="paramRuta">[C:\Windows\] backslash como última letra</param>
        ''' <param name="paramSoloNombre">[FICHERO]</param>
        ''' <param name="paramExtension">.DOCX</param>
        Public Sub New(ByVal paramRuta As String, ByVal paramSoloNombre As String, ByVal paramExtension As String)

            ' Llamar al constructor por defecto para inicializar las propiedades.
            Me.New()

            ' Si alguno de los parámetros no viene informado NO se hace nada.            
            If String.IsNullOrWhiteSpace(paramRuta) Then Exit Sub
            If String.IsNullOrWhiteSpace(paramSoloNombre) Then Exit Sub
            ' Any blank part leaves the object empty, with no exception.
            If String.IsNullOrWhiteSpace(paramExtension) Then Exit Sub


            ' si todos los componentes están OK, revisar la extensión y el backslash
            paramRuta = paramRuta.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)

            ' Trim runs after the separator swap. With "C:/Windows ", "FICHERO" and "DOCX" on
            ' Windows the result is "C:\Windows\FICHERO.DOCX". The name and the extension are not
            ' trimmed.
            paramRuta = paramRuta.Trim()

            If Not paramRuta.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
                paramRuta = paramRuta & System.IO.Path.DirectorySeparatorChar
            End If

            If Not paramExtension.StartsWith("."c) Then
                ' "DOCX" becomes ".DOCX", while ".DOCX" stays as it is.
                paramExtension = "." & paramExtension
            End If

            ' The joined string goes through the validating setter, so an invalid combination
            ' throws NombreDeFichero2020Exception from the constructor.
            Me.NombreCompletoFicheroString = paramRuta & paramSoloNombre & paramExtension

            ' Fin del constructor con String de Ruta (campo: C:\DIR1\), Parte del Nombre (campo: fichero) y Parte del String Extension (campo .pdf)

        End Sub

        ''' <summary>
        ''' Constructor usando una fileinfo que informa de un OBJETO, 
        ''' se crea su clon interno
        ''' </summary>
        ''' 
        Public Sub New(ByVal paramNombreFicheroFI As FileInfo)
            'Contructor basico. Sin workflow, sin validaciones
            ' Limpiando valores del objeto

            Me.campoNombreFicheroFileInfo = Nothing


            ' Si el nombre del fichero viene informado, se utiliza la variable PUBLICA del mismo
            If paramNombreFicheroFI IsNot Nothing Then
                ' The setter copies the FileInfo, and Nothing leaves the object empty. The
                ' widening conversion from FileInfo uses this constructor.
                Me.NombreFicheroFileInfo = paramNombreFicheroFI
            End If

        End Sub


        ''' <summary>
        ''' Hace una copia del fichero original
        '''  Nombre antiguo:  "c:\documentos\elfichero.docx"<br/>
        '''  Nombre y ruta :  "c:\documentos\elfichero.bak"<br/>
        ''' Es decir, cambiar toda la extensión y poner .bak<br/>
        ''' </summary>
        Public Sub CopiaFileToBackFile()

            ' si el fichero no existe, no se realiza una copia de seguridad.
            If System.IO.File.Exists(Me.NombreFicheroFileInfo.FullName) = False Then
                ' A missing source file is a silent no-op: no copy is made and no exception is
                ' raised. The object must hold a name, since FullName is read for this check.
                Exit Sub
            End If

            ' FileCopy2024Galvarel is disposed when the block ends, including when the exception below
            ' is thrown.
            Using fcqs As New FileCopy2024Galvarel(Me.NombreFicheroFileInfo, Me.NombreFicheroBackFileInfo)
                fcqs.ExecuteTrabajo()

                If fcqs.IsValid = False Then

                    Dim _errorEncontrado As String

                    ' Fabricar mensaje de error
                    Using ms As StringWriter = New StringWriter()
                        ms.WriteLine("----")
                        ms.WriteLine("Problemas al hacer una copia de seguridad Bak.")
                        ms.WriteLine("Fichero Original.: [{0}]", Me.NombreFicheroFileInfo.FullName)
                        ms.WriteLine("Fichero copia Bak: [{0}]", Me.NombreFicheroBackFileInfo.FullName)
                        ms.WriteLine("----")
                        ms.WriteLine(fcqs.ResultadoValidacion.ErrorContent.ToString)
                        ms.Flush()
                        _errorEncontrado = ms.ToString

                    End Using

                    ' The FileInfo passes through the widening operator into a new
                    ' NombreDeFichero2020, so the report lists the source file's computed parts.
                    ' The copy error text comes from ResultadoValidacion, and no inner exception
                    ' is passed.
                    Throw New NombreDeFichero2020Exception(
                        CType(Me.NombreFicheroFileInfo, NombreDeFichero2020),
                         _errorEncontrado,
                          Nothing)

                End If

            End Using

        End Sub


        ''' <summary>
        ''' Cambia la extensión del fichero pasado como dato de entrada
        ''' en la ruta del fichero. Devuelve un nombre completo de fichero
        ''' </summary>
        ''' <param name="paramRutaCompletaFichero">nombre correcto fichero con ruta</param>
        ''' <param name="paramNuevaExtension">nueva extensión .json, .txt, .lampara</param>
        ''' <returns>Un nuevo string con el nombre completo y la nueva extensión</returns>
        Public Shared Function ChangeExtension(ByVal paramRutaCompletaFichero As String, ByVal paramNuevaExtension As String) As String

            Try

                ' Path.ChangeExtension adds the dot when missing, so "bak" and ".bak" give the
                ' same result. Nothing as the new extension removes the extension, and a Nothing
                ' path returns Nothing.
                Return Path.ChangeExtension(paramRutaCompletaFichero, paramNuevaExtension)

            Catch ex As Exception

                Dim _errorEncontrado As String

                ' Fabricar mensaje de error
                Using msError As StringWriter = New StringWriter()

                    msError.WriteLine("Problemas al intentar cambiar la extension del fichero ")
                    If String.IsNullOrWhiteSpace(paramRutaCompletaFichero) Then

                        msError.WriteLine("Nombre del fichero tiene un valor NULL, empty o WhiteSpace")

                    Else
                        Dim ExtensionVieja As String = Path.GetExtension(paramRutaCompletaFichero)

                        msError.WriteLine("Extensión vieja [{0}]", ExtensionVieja)
                        msError.WriteLine("Nueva extensión [{0}]", paramNuevaExtension)
                    End If

                    msError.Flush()
                    _errorEncontrado = msError.ToString()

                End Using


                ' Any failure is rethrown through the string overload, with the original kept as
                ' InnerException.
                Throw New NombreDeFichero2020Exception(paramRutaCompletaFichero, _errorEncontrado, ex)

            End Try


        End Function


        ''' <summary>
        ''' Manda a empty el valor del fichero.
        ''' Limpia la variable
        ''' </summary>
        Public Sub Reset()

            ' Si se modifica el valor del fichero a EMPTY
            ' se llama al SET de la variable PUBLICA [NombreFicheroFileInfo]
            NombreFicheroFileInfo = Nothing

        End Sub


        ''' <summary>
        ''' Empty es solo un nombre. La función Empty 
        ''' fuerza al sistema a crear un nuevo objeto
        ''' Ver IsEmpty
        ''' </summary>
        ''' <returns></returns>
        Public Shared Function Empty() As NombreDeFichero2020
            ' Each call returns a new instance, so a caller can change it without affecting
            ' others.
            Return NombreDeFichero2020.CreateNew

        End Function

        ''' <summary>
        ''' True: sin un Nombre de fichero valido, definido
        ''' NO COMPRUEBA QUE EXISTA EL FICHERO 
        ''' </summary>
        ''' <returns>no hay fichero declarado, en otras palabras, está vacío</returns>
        Public Function IsEmpty() As Boolean

            ' Only checks whether a FileInfo is held; the disk is never touched.
            If Me.NombreFicheroFileInfo Is Nothing Then
                Return True
            Else
                Return False
            End If


        End Function

        ''' <summary>
        ''' Devuelve SOLO EL NOMBRE COMPLETO DEL FICHERO
        ''' Es la propiedad este momento NombreCompletoString
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String

            ' Como se dispone de una propiedad que trae el nombre del Fichero
            ' Se usa esa como salida estándar

            Return NombreCompletoFicheroString
        End Function


        ''' <summary>
        ''' Saca información del objeto. 
        ''' La información de salida la determina el autor de esta clase.
        ''' El código mostrará información de la clase referida al momento en el que es llamada la función
        ''' </summary>
        ''' <returns></returns>
        Public Function ToInforme() As String

            Dim pInforme As String


            ' Fabricar informe
            Using ms As StringWriter = New StringWriter(CultureInfo.CurrentCulture)

                ms.WriteLine("----")

                Dim formatear As String = "{0,-25}: [{1}]"

                ' The DeclaringType of the current method is always NombreDeFichero2020, even when
                ' this runs on a derived class.
                ms.WriteLine(formatear, "Clase",
                             System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Name)

                ' "F" is the current culture's full date and long time pattern.
                ms.WriteLine(formatear, "- Fecha del informe", DateTime.Now.ToString("F"))
                ms.WriteLine(formatear, "- El objeto contenido con el nombre de fichero, ¿esta declarado? ",
                             Not Me.IsEmpty)

                ' Reading Exists refreshes the FileInfo, so building the report touches the file
                ' system.
                ms.WriteLine(formatear, "- Existe el fichero en disco  ", Me.Exists.ToString)

                If Me.NombreFicheroFileInfo Is Nothing Then
                    ms.WriteLine(formatear, "- Nombre de fichero", "Tiene el valor NULL (problema)")
                Else
                    ms.WriteLine(formatear, "- Nombre de fichero ", Me.NombreFicheroFileInfo.Name)
                    ms.WriteLine(formatear, "- Directorio       ", Me.NombreFicheroFileInfo.DirectoryName)
                End If

                ' IMPORTNATE SIEMPRE PONER ESTO
                ms.WriteLine("/ Eof informe")

                ms.Flush()
                pInforme = ms.ToString()

            End Using

            Return pInforme


        End Function


        ''' <summary>
        ''' Esta función de compara con otros dos objetos de tipo NombreDeFichero2020
        ''' y devuelve TRUE si son o no iguales
        ''' 
        ''' Nombre completo del fichero: 
        ''' C:\DIR1\fichero1.mp3<br/>
        ''' </summary>
        ''' <param name="item1">el fichero original</param>
        ''' <param name="item2">el otro fichero a comparar</param>
        ''' <returns></returns>
        ''' 
        Public Overloads Shared Function Equals(ByVal item1 As NombreDeFichero2020,
                                                ByVal item2 As NombreDeFichero2020) As Boolean

            Dim str1 As String
            Dim str2 As String

            If item1 Is Nothing AndAlso item2 Is Nothing Then
                Return True

            ElseIf item1 Is Nothing AndAlso item2 IsNot Nothing Then
                Return False

            ElseIf item1 IsNot Nothing AndAlso item2 Is Nothing Then
                Return False

            End If

            ' ToUpper uses the current culture, so case is ignored as that culture defines it. Two
            ' empty objects compare equal.
            str1 = item1.FullName.ToUpper
            str2 = item2.FullName.ToUpper

            If str1.Length = 0 AndAlso str2.Length = 0 Then
                Return True

            ElseIf str1.Length = 0 AndAlso str2.Length > 0 Then
                Return False

            ElseIf str1.Length > 0 AndAlso str2.Length = 0 Then
                Return False

            End If

            ' true - iguales, false distintos
            Return String.Equals(str1, str2)

        End Function

        ''' <summary>
        ''' Devuelve el hash del objeto, calculado a partir de
        ''' la ruta, el nombre sin extensión y la extensión
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function GetHashCode() As Integer


            ' String hash codes in .NET 8 are randomized per process, so this value must not be
            ' stored or compared across runs.
            Dim hash As Long = Me.Ruta.ToUpper.GetHashCode()
            hash = hash Xor Me.GetNombreSinExtension.ToUpper.GetHashCode()
            hash = hash Xor Me.Extension.ToUpper.GetHashCode()

            ' Each Integer hash widens to Long with sign extension, and the XOR of sign-extended
            ' values stays inside the Int32 range, so Convert.ToInt32 cannot overflow.
            Return Convert.ToInt32(hash)


        End Function

        ''' <summary>
        ''' Dos objetos son iguales si todas sus propiedades son iguales
        ''' </summary>
        ''' <param name="obj">Un objeto es de tipo OBJECT, se tendrá que comprobar que sea el correcto</param>
        ''' <returns>True si iguales, false si NO iguales</returns>
        Public Overrides Function Equals(obj As Object) As Boolean

            'Check for null and compare run-time types.
            If (obj Is Nothing) OrElse (Not Me.GetType() Is obj.GetType()) Then
                ' Runtime types must match exactly, so an instance of a derived class never equals
                ' a NombreDeFichero2020 holding the same path.
                Return False

            Else

                ' En este momento el objeto es del mismo tipo
                ' NombreDeFichero2020
                Dim tmp = CType(obj, NombreDeFichero2020)

                Return Equals(Me, tmp)
            End If


        End Function

        ''' <summary>
        ''' Compara los objetos contra otro NombreDeFichero2020
        ''' </summary>
        ''' <returns>TRUE, FALSE segun sean iguales o no sean iguales</returns>
        ''' <exclude />
        Public Overloads Function Equals(other As NombreDeFichero2020) As Boolean Implements IEquatable(Of NombreDeFichero2020).Equals

            Return Equals(Me, other)

        End Function

        ''' <summary>
        ''' Igualdad
        ''' </summary>
        ''' <param name="item1"></param>
        ''' <param name="item2"></param>
        ''' <returns></returns>
        Public Shared Operator =(ByVal item1 As NombreDeFichero2020,
                                 ByVal item2 As NombreDeFichero2020) As Boolean

            ' The shared Equals handles Nothing on either side, so "x = Nothing" returns a Boolean
            ' instead of failing.
            Return Equals(item1, item2)

        End Operator

        ''' <summary>
        ''' Desigualdad
        ''' </summary>
        ''' <param name="item1"></param>
        ''' <param name="item2"></param>
        ''' <returns></returns>
        Public Shared Operator <>(ByVal item1 As NombreDeFichero2020,
                                  ByVal item2 As NombreDeFichero2020) As Boolean

            Return Not Equals(item1, item2)

        End Operator

        Public Shared Function FileInfoEquals(ByRef paramFiUno As FileInfo, ByRef paramFiDos As FileInfo) As Boolean

            Dim str1 As String
            Dim str2 As String

            If paramFiUno Is Nothing AndAlso paramFiDos Is Nothing Then
                Return True

            ElseIf paramFiUno Is Nothing AndAlso paramFiDos IsNot Nothing Then
                Return False

            ElseIf paramFiUno IsNot Nothing AndAlso paramFiDos Is Nothing Then
                Return False

            End If

            ' Full paths are compared upper-cased in the current culture. FileInfo already
            ' resolved relative names against the current directory, so "fichero.dat" and its
            ' absolute form there match.
            str1 = paramFiUno.FullName.ToUpper
            str2 = paramFiDos.FullName.ToUpper

            ' true - iguales, false distintos
            Return String.Equals(str1, str2)

        End Function


        ' ---------------------------------------------------------------------
        ' Conversiones - Casting de valores

        ''' <summary>
        ''' se ha producido un cambio de tipo de fileinfo a NombreDeFichero2020
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns></returns>
        Public Shared Widening Operator CType(ByVal value As FileInfo) As NombreDeFichero2020
            ' infor 1
            Return New NombreDeFichero2020(value)
        End Operator

        ''' <summary>
        ''' se ha producido un cambio de tipo de string a NombreDeFichero2020
        ''' </summary>
        ''' <param name="value"></param>
        ''' <returns></returns>
        Public Shared Widening Operator CType(ByVal value As String) As NombreDeFichero2020
            ' infor 2
            Return New NombreDeFichero2020(value)
        End Operator


        ''' <summary>
        ''' Constructor de copia, se crea UN CLON del objeto pasado
        ''' </summary>
        Public Sub New(ByVal paramNombreDeFichero2020 As NombreDeFichero2020)
            ' Constructor de copia, se crea UN CLON del pasado
            'Contructor basico. Sin workflow, sin validaciones

            ' Llamar al contructor por defecto para inicializar las propiedades
            Me.New()

            ' Copiando valores del objeto            
            Me.NombreFicheroFileInfo = paramNombreDeFichero2020.NombreFicheroFileInfo


        End Sub

        ''' <summary> 
        ''' Crea un objeto con un valor existente.
        ''' Se crea un clon del objeto ORIGINAL
        ''' campo.GetType = NombreDeFichero2020
        ''' </summary>
        ''' <remarks>
        ''' Ojo, la informacion se copia a través de la variable publica
        ''' preparada como NombreFicheroFileInfo
        ''' </remarks>
        ''' <returns>Un nuevo objeto NombreDeFichero2020</returns>
        Public Shared Function Create(ByVal paramNombreDeFichero2020 As NombreDeFichero2020) As NombreDeFichero2020

            ' Nothing gives an empty object and never reaches the copy constructor, which reads
            ' the source's NombreFicheroFileInfo directly.
            If paramNombreDeFichero2020 Is Nothing Then
                Return CreateNew()

            Else
                ' The copy constructor assigns through NombreFicheroFileInfo, so the new object
                ' gets its own FileInfo instance.
                Return New NombreDeFichero2020(paramNombreDeFichero2020)

            End If

        End Function

        ''' <summary>
        ''' Crea un clon del primer objeto.
        ''' De esta forma el original y el nuevo
        ''' son objetos distintos
        ''' </summary>
        ''' <returns></returns>
        Public Function Clone() As NombreDeFichero2020

            ' Cloning goes through the full name string, so the path is validated again. An empty
            ' source gives an empty clone because New(String) skips blank names. Event subscribers
            ' are not carried over to the clone.
            Return New NombreDeFichero2020(Me.FullName) ' Instanciar un nuevo objeto usando el nombre de fichero

        End Function


        ''' <summary>
        '''  Redirige la llamada a la función CLONE de esta clase.
        ''' </summary>
        ''' <returns>Un nuevo objeto clonado de esta clase</returns>
        Public Shadows Function MemberwiseClone() As Object

            ' Shadows hides Object.MemberwiseClone only when called through this type, and the
            ' result is a Clone, not a field-by-field copy.
            Return Clone()

        End Function

        ''' <summary>
        ''' Devuelve una copia del objeto actual, no hay necesidad de destruir
        ''' el objeto original para adquirir el valor del nuevo.
        ''' </summary>
        ''' <returns></returns>
        Protected Function ClonaMe() As Object

            Return Clone()

        End Function

        ''' <summary>
        ''' Implementación de ICloneable, devuelve una copia del objeto actual
        ''' </summary>
        Private Function CloneObjeto() As Object Implements ICloneable.Clone

            ' ICloneable.Clone is implemented privately so that the public Clone can return a
            ' typed NombreDeFichero2020.
            Return Me.ClonaMe()

        End Function

        ' ------------------------------------------------------------------------------
        ' Implementar el control de memoria del Framework
        ' Buena practica es el uso del DISPOSABLE

        Private campoDisposedValue As Boolean ' To detect redundant calls
        ''' <summary>
        ''' Gestión de memoria, comprobar si el objeto NO ha sido destruido, haciendo Dispose
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property


        ''' <summary>
        ''' Libera los objetos usados por la clase
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' EN ESta seccion se cierra y libera la memoria de los objetos usados

            If campoDisposedValue Then
                Return
            End If

            ' The flag is set before the name is cleared, so a Dispose called again from a change
            ' handler returns at once.
            campoDisposedValue = True

            ' MIEMBROS TIPO GESTION
            If paramQuienMeLLama Then
                ' Free any other managed objects here.
                ' 
                If NombreFicheroFileInfo IsNot Nothing Then
                    ' The name is cleared through the setter, so Dispose raises PropertyChanging,
                    ' PropertyChanged and NombreFicheroChanged to any current subscribers.
                    NombreFicheroFileInfo = Nothing
                End If
            End If

        End Sub

        ''' <summary>
        ''' Libera los recursos del objeto
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambiar las dos líneas. Poner el código de limpieza en Dispose(bool disposing).
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub


    End Class


End Namespace
