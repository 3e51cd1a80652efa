''' <summary>
''' 005's BaseTable (Save through SqlCommandBuilder, Search, GetDataSet) against the SQL Server
''' stand-in under Mono.
''' </summary>
Public Class DatabaseTests
    Public Sub New()
        Services.Start()
    End Sub

    <Fact>
    Public Sub SaveInsertsThenUpdatesAndSearchReadsItBack()
        EnsureExpenseTable()
        Dim gudAccount As Guid = Guid.NewGuid()
        Dim objExpenses As New TTS.Expenses()
        Dim objExpense As New TTS.Expense()
        objExpense.ID = 7 : objExpense.Name = "Taxi" : objExpense.DefaultExpenseRate = 12.5D : objExpense.Billable = True
        objExpense.AccountId = gudAccount : objExpense.CreationDate = New Date(2015, 1, 5, 15, 4, 5, 123)
        objExpenses.Save(objExpense)
        Assert.NotEqual(Guid.Empty, objExpense.ExpenseId)

        objExpense.Name = "Taxi fare" : objExpense.DefaultExpenseRate = 14.75D : objExpense.DisabledEditingOfRate = True
        objExpenses.Save(objExpense)

        Dim arrFound As ArrayList = objExpenses.Search("Select * from tblExpense where ExpenseId = '" & objExpense.ExpenseId.ToString & "'")
        Dim objRead As TTS.Expense = CType(Assert.Single(arrFound), TTS.Expense)
        Assert.Equal("Taxi fare", objRead.Name)
        Assert.Equal(14.75D, objRead.DefaultExpenseRate)
        Assert.True(objRead.Billable And objRead.DisabledEditingOfRate)
        Assert.Equal(New Date(2015, 1, 5, 15, 4, 5, 123), objRead.CreationDate)

        Dim dt As DataTable = TTS.BaseTable.GetDataSet("Select ID, Name from tblExpense where AccountId = '" & gudAccount.ToString & "' and Billable = 1").Tables(0)
        Assert.Equal("ID Name", String.Join(" ", dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Assert.Equal(7, dt.Rows.Cast(Of DataRow).Single()("ID"))
    End Sub

    ''' <summary>Without the database script the test makes the one table it needs.</summary>
    Private Sub EnsureExpenseTable()
        Using cn As New SqlConnection("Data Source=127.0.0.1,1433;Initial Catalog=master;User ID=sa;Password=sa")
            cn.Open()
            Dim cmd As New SqlCommand("IF NOT EXISTS (SELECT name FROM sys.databases WHERE name = N'BraveTraV2') CREATE DATABASE BraveTraV2", cn)
            cmd.ExecuteNonQuery()
            cn.ChangeDatabase("BraveTraV2")
            cmd = New SqlCommand("IF OBJECT_ID(N'dbo.tblExpense', N'U') IS NULL CREATE TABLE [dbo].[tblExpense]([ExpenseId] [uniqueidentifier] NOT NULL PRIMARY KEY, [ID] [int] NULL, [Name] [nvarchar](255) NULL, [ExpenseTypeId] [uniqueidentifier] NULL, [DefaultExpenseRate] [decimal](18, 2) NULL, [DisabledEditingOfRate] [bit] NULL, [Billable] [bit] NULL, [StatusId] [uniqueidentifier] NULL, [StatusChangeDate] [datetime] NULL, [CreationDate] [datetime] NULL, [CreatedById] [uniqueidentifier] NULL, [ModificationDate] [datetime] NULL, [ModifyById] [uniqueidentifier] NULL, [AccountId] [uniqueidentifier] NULL)", cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
