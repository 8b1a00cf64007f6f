' Configures Entity Framework migrations for the TransportationDB context so schema changes apply
' automatically, with no seed data.
Imports System.Data.Entity
Imports System.Data.Entity.Migrations

Friend NotInheritable Class Configuration
    Inherits DbMigrationsConfiguration(Of TransportationDB)

    Public Sub New()
        AutomaticMigrationsEnabled = True
    End Sub

    Protected Overrides Sub Seed(context As TransportationDB)
    End Sub
End Class
