''' <summary>
''' Periodicidad con la que se pagan las cuotas del préstamo
''' </summary>
Public Enum PeriodicidadPagoPrestamoEnum
    Anual
    Semestral
    Cuatrimestral
    Trimestral
    Bimensual
    Mensual
End Enum
