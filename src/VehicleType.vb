''' <summary>
''' A kind of vehicle, stored in VehicleTypes.
''' </summary>
Public Class VehicleType
    Public Property VehicleTypeId As Integer
    Public Property Name As String
    Public Property Description As String
    Public Property NumberOfAxles As Integer
End Class
