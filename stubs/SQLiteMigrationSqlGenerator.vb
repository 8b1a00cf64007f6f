' Stand-in for what SQL Server gave these migrations: writes the operations they produce, and
' only those, as SQLite SQL. SQLite adds no constraint to an existing table and has no ALTER
' COLUMN: a foreign key goes into its table's CREATE TABLE; a column is added anew.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Common
Imports System.Data.Entity.Core.Common.CommandTrees
Imports System.Data.Entity.Infrastructure.DependencyResolution
Imports System.Data.Entity.Migrations.Model
Imports System.Data.Entity.Migrations.Sql

Public Class SQLiteMigrationSqlGenerator
    Inherits MigrationSqlGenerator

    Public Overrides Function Generate(migrationOperations As IEnumerable(Of MigrationOperation), providerManifestToken As String) As IEnumerable(Of MigrationStatement)
        ProviderManifest = DbConfiguration.DependencyResolver.GetService(Of DbProviderServices)("System.Data.SQLite").GetProviderManifest(providerManifestToken)
        Dim statements As New List(Of String)
        For Each operation In migrationOperations
            Select Case True
                Case TypeOf operation Is CreateTableOperation
                    Dim table = CType(operation, CreateTableOperation)
                    Dim parts = table.Columns.Select(AddressOf ColumnSql).ToList()
                    If Not table.Columns.Any(Function(c) c.IsIdentity) Then parts.Add("PRIMARY KEY (" & Names(table.PrimaryKey.Columns) & ")")
                    ' Foreign keys are written only inside the CREATE TABLE of a dependent table
                    ' created in the same call. An AddForeignKeyOperation on a table that already
                    ' exists writes nothing here, whereas SQL Server's generator emits ALTER TABLE
                    ' ADD CONSTRAINT for it.
                    For Each key In migrationOperations.OfType(Of AddForeignKeyOperation)().Where(Function(f) f.DependentTable = table.Name)
                        parts.Add("FOREIGN KEY (" & Names(key.DependentColumns) & ") REFERENCES " & Name(key.PrincipalTable) & " (" & Names(key.PrincipalColumns) & ")" & If(key.CascadeDelete, " ON DELETE CASCADE", ""))
                    Next
                    statements.Add("CREATE TABLE " & Name(table.Name) & " (" & String.Join(", ", parts) & ")")
                Case TypeOf operation Is CreateIndexOperation
                    Dim index = CType(operation, CreateIndexOperation)
                    statements.Add("CREATE " & If(index.IsUnique, "UNIQUE ", "") & "INDEX " & Quote(index.Name) & " ON " & Name(index.Table) & " (" & Names(index.Columns) & ")")
                Case TypeOf operation Is DropIndexOperation
                    statements.Add("DROP INDEX " & Quote(CType(operation, DropIndexOperation).Name))
                Case TypeOf operation Is DropTableOperation
                    statements.Add("DROP TABLE " & Name(CType(operation, DropTableOperation).Name))
                ' SQL Server's generator writes one ALTER TABLE ALTER COLUMN here. This stub
                ' writes four statements instead: for VIN it renames VIN to old_VIN, adds VIN with
                ' its new definition, copies the values back, then drops old_VIN.
                Case TypeOf operation Is AlterColumnOperation
                    Dim alter = CType(operation, AlterColumnOperation)
                    Dim table = Name(alter.Table), column = Quote(alter.Column.Name), old = Quote("old_" & alter.Column.Name)
                    statements.Add("ALTER TABLE " & table & " RENAME COLUMN " & column & " TO " & old)
                    statements.Add("ALTER TABLE " & table & " ADD COLUMN " & ColumnSql(alter.Column))
                    statements.Add("UPDATE " & table & " SET " & column & " = " & old)
                    statements.Add("ALTER TABLE " & table & " DROP COLUMN " & old)
                Case TypeOf operation Is HistoryOperation
                    statements.AddRange(CType(operation, HistoryOperation).CommandTrees.Select(AddressOf HistorySql))
                Case TypeOf operation Is AddForeignKeyOperation, TypeOf operation Is DropForeignKeyOperation
                    ' Written with, or dropped with, the dependent table.
                Case Else
                    ' Every other operation kind throws here, for example adding or renaming a
                    ' column. SQL Server's generator writes SQL for each of those kinds.
                    Throw New NotSupportedException(operation.GetType().Name)
            End Select
        Next
        Return statements.Select(Function(s) New MigrationStatement With {.Sql = s})
    End Function

    ' An identity column is the key of its table.
    Private Function ColumnSql(column As ColumnModel) As String
        If column.IsIdentity Then Return Quote(column.Name) & " INTEGER PRIMARY KEY AUTOINCREMENT"
        Dim sql = Quote(column.Name) & " " & ProviderManifest.GetStoreType(column.TypeUsage).EdmType.Name
        If column.IsNullable = False Then sql &= " NOT NULL"
        If column.DefaultValue IsNot Nothing Then sql &= " DEFAULT " & Literal(column.DefaultValue)
        Return sql
    End Function

    Private Shared Function HistorySql(tree As DbModificationCommandTree) As String
        Dim table = Quote(CType(tree.Target.Expression, DbScanExpression).Target.Table)
        If TypeOf tree Is DbInsertCommandTree Then
            Dim clauses = CType(tree, DbInsertCommandTree).SetClauses.Cast(Of DbSetClause)()
            Return "INSERT INTO " & table & " (" & String.Join(", ", clauses.Select(Function(c) ExpressionSql(c.Property))) &
                ") VALUES (" & String.Join(", ", clauses.Select(Function(c) ExpressionSql(c.Value))) & ")"
        End If
        Return "DELETE FROM " & table & " WHERE " & ExpressionSql(CType(tree, DbDeleteCommandTree).Predicate)
    End Function

    Private Shared Function ExpressionSql(expression As DbExpression) As String
        Select Case expression.ExpressionKind
            Case DbExpressionKind.And, DbExpressionKind.Equals
                Dim binary = CType(expression, DbBinaryExpression)
                Return ExpressionSql(binary.Left) & If(expression.ExpressionKind = DbExpressionKind.And, " AND ", " = ") & ExpressionSql(binary.Right)
            Case DbExpressionKind.Property
                Return Quote(CType(expression, DbPropertyExpression).Property.Name)
            Case DbExpressionKind.Constant
                Return Literal(CType(expression, DbConstantExpression).Value)
            Case Else
                Throw New NotSupportedException(expression.ExpressionKind.ToString())
        End Select
    End Function

    ' A migration statement is text alone, so the values it is handed are written as quoted literals.
    Private Shared Function Literal(value As Object) As String
        If TypeOf value Is Byte() Then Return "X'" & Convert.ToHexString(CType(value, Byte())) & "'"
        Return "'" & value.ToString().Replace("'", "''") & "'"
    End Function

    ' Table names come as "dbo.Name"; SQLite takes Name.
    Private Shared Function Name(table As String) As String
        Return Quote(table.Substring(table.IndexOf("."c) + 1))
    End Function

    Private Shared Function Names(columns As IEnumerable(Of String)) As String
        Return String.Join(", ", columns.Select(AddressOf Quote))
    End Function

    Private Shared Function Quote(identifier As String) As String
        Return """" & identifier & """"
    End Function
End Class
