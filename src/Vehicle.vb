Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' A vehicle, stored in VehicleTable.
''' </summary>
<Table("VehicleTable")>
Public Class Vehicle
    ''' <summary>
    ''' By EF convention this Integer property is the key, and the database generates its values as
    ''' an identity column.
    ''' </summary>
    Public Property VehicleId As Integer
    <Column("MakeOfCar")>
    Public Property Make As String
    Public Property Model As String
    Public Property VIN As String
    Public Property LicensePlate As String
    Public Property VehicleType As VehicleType
End Class
