Option Explicit On
Option Strict On
Option Infer Off

Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Util.Converter

    ''' <summary>
    ''' Esta clase se usa para convertir un valor Boolean en su contrario.
    ''' 
    ''' Suministra métodos statics para convertir un valor Boolean.
    ''' </summary>
    <ValueConversion(GetType(Boolean), GetType(Boolean))>
    Public Class BooleanToNotBooleanConverter
        Implements IValueConverter
        Implements IDisposable


        Public Shared Function [Convert](paramValorBoolean As Boolean) As Boolean
            Return Not paramValorBoolean

        End Function

        Public Shared Function [ConvertBack](paramValorBoolean As Boolean) As Boolean

            ' Negation is its own inverse, Not (Not x) = x, so converting back is the same
            ' operation.
            Return Convert(paramValorBoolean)

        End Function

        ''' <summary>
        ''' value must not be Nothing and targetType must be exactly Boolean; anything else throws
        ''' instead of returning UnsetValue. A Nullable(Of Boolean) target, such as
        ''' ToggleButton.IsChecked, is rejected.
        ''' </summary>
        Public Function [Convert](ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Else
                If targetType IsNot GetType(Boolean) Then
                    Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.Boolean] ", NameOf(targetType))
                End If
            End If

            Dim result As Object
            Try
                ' System.Convert.ToBoolean accepts Boolean, the strings "True" and "False" in any
                ' case, and numbers, where any non-zero value is True, so 0 gives True after
                ' inversion. A value it cannot convert, such as "abc", yields UnsetValue, which
                ' WPF treats as no value and falls back from.
                result = [Convert](System.Convert.ToBoolean(value))
            Catch ex As Exception
                result = DependencyProperty.UnsetValue
            End Try

            Return result
        End Function

        Public Function [ConvertBack](value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then
                Throw New ArgumentNullException(NameOf(value), "El valor de entrada no debe de ser nulo")
            Else
                If targetType IsNot GetType(Boolean) Then
                    Throw New ArgumentException("El tipo convertido tiene que ser exactamente [System.Boolean] ", NameOf(targetType))
                End If
            End If

            Dim result As Object
            Try
                ' Same inversion as Convert, for the same reason.
                result = [Convert](System.Convert.ToBoolean(value))
            Catch ex As Exception
                result = DependencyProperty.UnsetValue
            End Try

            Return result

        End Function

        Private campoDisposedValue As Boolean

        ''' <summary>
        ''' Devuelve TRUE si el objeto ha sido liberado de la memoria.
        ''' </summary>
        ''' <returns>boolean</returns>
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return campoDisposedValue
            End Get
        End Property


        ''' <summary>
        ''' Para evitar el temido [warning]
        ''' ======================================================================================================
        ''' 
        '''         CA1063: Implement IDisposable Correctly
        '''
        ''' ======================================================================================================
        ''' </summary>
        ''' <param name="paramQuienMeLLama">boolean Parametro</param>
        Protected Overridable Sub Dispose(ByVal paramQuienMeLLama As Boolean)
            ' Only Dispose(True) sets the flag; the call from Finalize changes nothing.
            If Not campoDisposedValue Then
                If paramQuienMeLLama Then
                    ' Libera cualquier otro objeto gestionado aquí
                    campoDisposedValue = True
                End If

                '' Libera los recursos no administrados compartidos aquí
            End If
        End Sub

        ''' <summary>
        ''' Creamos un Dispose y colocamos bajo nuestro control y responsabilidad 
        ''' el tema de Liberar la cola de mensajes del sistema.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' No cambie este código, coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(True)
            ''Indicamos al recolector de basura que no lance el destructor, si es que usamos el Dispose.
            GC.SuppressFinalize(Me)
        End Sub


        ''' <summary>
        ''' No tocar. Este método es muy importante. 
        ''' Lo que hace es liberar la cola de mensajes del sistema. 
        ''' Para que otras clases puedan gestionar los posibles mensajes, 
        ''' y que no se pierdan en el limbo de la memoria. 
        ''' </summary>
        Protected Overrides Sub Finalize()
            'No cambie este código. Coloque el código de limpieza en el método Dispose(disposing As Boolean).
            Dispose(False)

            MyBase.Finalize()
        End Sub

    End Class

End Namespace
