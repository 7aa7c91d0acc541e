Option Explicit On
Option Strict On

Namespace Converter
<Flags()>
Public Enum EConvertir
    ''' <summary>
    ''' None has no bits, so HasFlag(None) is true for every value.
    ''' </summary>
    None = 0

    ''' <summary>
    ''' Añade como filtro de conversión a realizar el ampersand (&)
    ''' </summary>
    SoloAmpersand = 1

    ''' <summary>
    ''' Añade como filtro de conversión a realizar los angulitos (< y >)
    ''' </summary>
    SoloAngulitos = 2

    ''' <summary>
    ''' Añade como filtro de conversión a realizar  el carácter (")
    ''' </summary>
    SoloComilasDobles = 4

    ''' <summary>
    ''' Añade como filtro de conversión a realizar  el carácter (')
    ''' </summary>
    SoloComilasSencillas = 8


    ''' <summary>
    ''' Añade como filtro de conversión a realizar
    ''' El carácter de la (ñ, no existe en HTML así que lo cambio por "&#241");
    ''' El carácter (ª existe en HTML = &ordf) así que no lo cambio);
    ''' El carácter de (º existe en HTML = &ordm) así que no lo cambio);
    ''' </summary>
    SoloCaracteres = 16

    ''' <summary>
    ''' Añade como filtro de conversión a realizar
    ''' Las vocales acentudas ('á','é','í','ó','ú')
    ''' </summary>
    SoloVocalesAcentuadas = 32

    ''' <summary>
    ''' Aplica todos los filtros de conversión
    ''' </summary>
    Todo = 64
End Enum
End Namespace
