Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Migrations
Imports System.Data.Entity.Migrations.Infrastructure
Imports System.Data.SQLite
Imports System.IO
Imports DataAccess.Migrations
Imports Xunit

' Each test runs the project's Configuration through EF's DbMigrator, as ef6 does, on a new SQLite file.
Public Class MigrationJobsTests
    Implements IDisposable

    ''' <summary>
    ''' GetTempFileName creates an empty file, and SQLite opens a zero-length file as an empty
    ''' database. So each test's migrations start from no tables, and Dispose removes the file
    ''' afterwards.
    ''' </summary>
    Private ReadOnly _file As String = Path.GetTempFileName()

    Private Function Migrator(Optional force As Boolean = False) As DbMigrator
        ' With force left False, DbMigrator throws AutomaticDataLossException whenever an
        ' automatic step would lose data. RemovingEverythingNeedsForce relies on that.
        Return New DbMigrator(New Configuration With {.AutomaticMigrationDataLossAllowed = force, .TargetDatabase = New DbConnectionInfo("Data Source=" & _file, "System.Data.SQLite")})
    End Function

    Private Function Scalar(sql As String, ParamArray values() As Object) As Object
        Using connection As New SQLiteConnection("Data Source=" & _file)
            connection.Open()
            Using command As New SQLiteCommand(sql, connection)
                For i = 0 To values.Length - 1
                    ' Values are bound in argument order as @p0, @p1 and so on, so the sql text
                    ' must use exactly those names.
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ' Inserts a vehicle, with a VIN only where one is given, and reads back the VIN stored.
    Private Function InsertedVin(ParamArray vin() As Object) As String
        ' With no argument, DEFAULT VALUES leaves the VIN to the column's default. The SELECT then
        ' finds the new row through last_insert_rowid() on the same connection, and ExecuteScalar
        ' returns its VIN.
        Return Scalar(If(vin.Length = 0, "INSERT INTO VehicleTable DEFAULT VALUES", "INSERT INTO VehicleTable (VIN) VALUES (@p0)") &
                      "; SELECT VIN FROM VehicleTable WHERE VehicleId = last_insert_rowid()", vin)
    End Function

    <Fact>
    Public Sub UpdateGivesMissingVinsTbd()
        Migrator().Update()

        Assert.Equal("TBD", InsertedVin())
        Assert.Equal("V1", InsertedVin("V1"))
        ' Update with no target applies every migration, so none are left pending afterwards.
        Assert.Empty(Migrator().GetPendingMigrations())
    End Sub

    <Fact>
    Public Sub RollBackGivesNewRowsOneAndKeepsOldRows()
        Migrator().Update()
        InsertedVin()

        ' Migrating to this named migration reverts the later ones. The row already stored keeps
        ' "TBD", while rows inserted afterwards get "1" from the default the column has at this
        ' step.
        Migrator().Update("201204010309588_CustomCodeMigration_AutomaticMigration")

        Assert.Equal("TBD", CStr(Scalar("SELECT VIN FROM VehicleTable")))
        Assert.Equal("1", InsertedVin())
    End Sub

    <Fact>
    Public Sub RemovingEverythingNeedsForce()
        Migrator().Update()

        ' "0" is EF's name for the empty database, so this target reverts every migration.
        ' Dropping the tables would lose data, so without force the call throws.
        Assert.Throws(Of AutomaticDataLossException)(Sub() Migrator().Update("0"))
        Migrator(force:=True).Update("0")

        ' SQLite returns COUNT(*) as Int64, so the expected value is 0L to match the boxed
        ' result's type.
        Assert.Equal(0L, Scalar("SELECT COUNT(*) FROM sqlite_master WHERE name IN (@p0, @p1, @p2)", "VehicleTable", "VehicleTypes", "__MigrationHistory"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_file)
    End Sub
End Class
