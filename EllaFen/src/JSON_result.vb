''' <summary>
''' The portal's print data, as the print link's JSON gives it. Only one of manifest, import and
''' consignment is filled, the one that labeltype names.
''' </summary>
Public Class JSON_result
    Public labeltype As String
    Public manifest As JSON_manifest
    Public import As JSON_consignments
    Public consignment As JSON_consignments
End Class

Public Class JSON_consignments
    Public consignments As DataTable
End Class

''' <summary>
''' The totals become the manifest report's parameters; the consignments fill its data set.
''' </summary>
Public Class JSON_manifest
    Inherits JSON_consignments
    Public manifest_id As String
    Public close_date As String
    Public customer_desc As String
    Public total_NI As String
    Public total_SI As String
    Public total_UK As String
    Public total_EURO As String
    Public total_cartons As String
    Public total_pallets As String
    Public total_halfpallets As String
    Public total_others As String
    Public total_nd As String
    Public total_eco As String
    Public total_weight As String
End Class
