Imports Aldenor.Types

Namespace Aldenor.Types
    ''' <summary>
    ''' These only delegate to SwDate, so calls through this module and direct SwDate calls give the
    ''' same result.
    ''' </summary>
    Public Module DateExtensions
        ''' <summary>
        ''' Indica si la fecha pasada representa una fecha vacía (es decir, 01/01/9999)
        ''' </summary>
        ''' <param name="dtDate">La fecha sobre la que se hace la comprobación</param>
        ''' <returns>Si es vacía o no</returns>
        Public Function IsEmptyDate(dtDate As DateTime) As Boolean
            Return SwDate.IsEmptyDate(dtDate)
        End Function

        ''' <summary>
        ''' Indica si la fecha pasada representa una fecha no vacía (es decir, diferente a 01/01/9999)
        ''' </summary>
        ''' <param name="dtDate">La fecha sobre la que se hace la comprobación</param>
        ''' <returns>Si no es vacía o no</returns>
        Public Function IsNotEmptyDate(dtDate As DateTime) As Boolean
            Return SwDate.IsNotEmptyDate(dtDate)
        End Function

        ''' <summary>
        ''' Rutina que devuelve una fecha formateada como dd/mm/yyyy
        ''' </summary>
        ''' <param name="dtDate">Fecha a formatear</param>
        ''' <param name="boolShowEmptyDateAsBlank">Indica si se ha de devolver una cadena en blanco para las fechas vacías de apoyo (es decir, 01/01/9999)</param>
        ''' <returns>La fecha formateada</returns>
        Public Function FormatShortDate(dtDate As Date, Optional boolShowEmptyDateAsBlank As Boolean = False) As String
            ' The flag passes through unchanged. With the default False, placeholder dates are
            ' formatted like any other date.
            Return SwDate.FormatShortDate(dtDate, boolShowEmptyDateAsBlank)
        End Function
    End Module
End Namespace
