Imports System.Data.Entity

''' <summary>
''' The vehicles database that the migrations bring up to date.
''' </summary>
Public Class TransportationDB
    Inherits DbContext

    Public Property Vehicles As DbSet(Of Vehicle)
    Public Property VehicleTypes As DbSet(Of VehicleType)
End Class
