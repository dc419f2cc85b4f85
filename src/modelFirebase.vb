''' <summary>
''' Public-field data classes that only hold values. Resultado holds results, each with a detalles
''' whose condiciones and beneficios contain items that list articulos, describing promotions. Venda
''' carries a sale with its detallesVenda lines and pagos. Fechamento and FechamentoEnvio hold
''' closing totals, and Empresa holds connection settings.
''' </summary>
Public Class articulos

    Public codigoBarras As String
    Public nombre As String


End Class
Public Class beneficios

    ''' <summary>
    ''' Starts as Nothing, so code that reads it must check for a missing list.
    ''' </summary>
    Public items As List(Of items)


End Class
Public Class condiciones

    Public items As List(Of items)


End Class
Public Class descripcion

    Public i As String


End Class
Public Class detalles

    ''' <summary>
    ''' Both nested objects start as Nothing until assigned.
    ''' </summary>
    Public beneficios As beneficios
    Public condiciones As condiciones
    ''' <summary>
    ''' Amounts are kept as text here, unlike the Decimal amounts in detallesVenda.
    ''' </summary>
    Public descuento As String
    Public paga As String
    Public precio As String


End Class
Public Class detallesVenda
    Public codigoArticulo As String
    Public codigoBarras As String
    Public descripcionArticulo As String
    Public cantidad As Decimal
    Public importeUnitario As Decimal
    Public importe As Decimal
    Public descuento As Decimal
    Public recargo As Decimal

End Class
Public Class Empresa
    Public Senha As String
    Public idEmpresa As String
    Public idLocal As String
    Public enderecoAPI As String
    ''' <summary>
    ''' Each of these three settings starts as "1" unless it is overwritten.
    ''' </summary>
    Public versaoPDV As String = "1"
    Public versaobackend As String = "1"
    Public intervalo As String = "1"
End Class
Public Class Fechamento
    Public nr_caixa As Integer = 0
    Public dt_fecha As Date
    ''' <summary>
    ''' The integer 0 is implicitly converted to the string "0".
    ''' </summary>
    Public valorMov As String = 0
    Public movimento As Integer = 0
    Public valorCancelado As String = 0
    Public movimentoCancelados As Integer = 0
End Class
''' <summary>
''' Holds the same totals as Fechamento, but amounts are typed Decimal and the date is text.
''' </summary>
Public Class FechamentoEnvio
    Public fechaVentas As String
    Public montoVentaLiquida As Decimal
    Public cantidadMovimientos As Integer = 0
    Public montoCancelaciones As Decimal
    Public cantidadCancelaciones As Integer = 0
End Class
Public Class items

    Public articulos As List(Of articulos)
    Public cantidad As String


End Class
Public Class pagos
    ''' <summary>
    ''' These defaults apply to each new payment unless the caller overwrites them.
    ''' </summary>
    Public codigoTipoPago As Integer = 9
    Public codigoMoneda As String = "986"
    Public importe As Decimal
    Public cotizacion As Decimal = 1
    ''' <summary>
    ''' Optional card and customer details default to Nothing.
    ''' </summary>
    Public documentoCliente As String = Nothing
    Public bin As String = Nothing

    Public ultimosDigitosTarjeta As String = Nothing

    Public numeroAutorizacion As String = Nothing
    Public codigoTarjeta As String = Nothing

End Class
Public Class Resultado

    Public total As String
    Public results As List(Of results)


End Class

Public Class results

    ''' <summary>
    ''' autor reuses the descripcion class, not a string.
    ''' </summary>
    Public autor As descripcion
    Public descripcion As String
    Public detalles As detalles
    Public id As Integer
    Public limitePromocionesPorTicket As Integer
    Public tipo As String
    Public titulo As String
    Public vigenciaDesde As String
    Public vigenciaHasta As String


End Class
Public Class Venda


    Public fecha As String
    Public numero As String
    Public descuentoTotal As Decimal
    Public recargoTotal As Decimal
    Public codigoMoneda As String = "986"
    Public cotizacion As Integer = 1
    Public total As Decimal
    Public cancelacion As Boolean = False
    Public documentoCliente As String = ""
    ''' <summary>
    ''' Both lists are created with the object, so lines and payments can be added immediately
    ''' without a Nothing check.
    ''' </summary>
    Public detalles As New List(Of detallesVenda)
    Public pagos As New List(Of pagos)
End Class
