' Stand-in for what SQL Server gave these migrations: registers, for the invariant name
' System.Data.SQLite, SQLite's ADO.NET factory, its EF provider services and the migration SQL
' generator. Entity Framework finds it in TransportationDB's assembly.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Common
Imports System.Data.SQLite
Imports System.Data.SQLite.EF6

Public Class SQLiteConfiguration
    Inherits DbConfiguration

    Public Sub New()
        SetProviderFactory("System.Data.SQLite", SQLiteFactory.Instance)
        SetProviderServices("System.Data.SQLite", SQLiteProviderFactory.Instance.GetService(GetType(DbProviderServices)))
        SetMigrationSqlGenerator("System.Data.SQLite", Function() New SQLiteMigrationSqlGenerator())
    End Sub
End Class
