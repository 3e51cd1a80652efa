' Runs a caller-supplied SQL query against the connection string from TTS.Utilities and returns
' the resulting rows loaded into a named table of a dsReport typed dataset.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Math

Imports System.Web
Imports System
Imports System.Drawing.Imaging


Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Web.HttpServerUtility


Public Class Report

    Function GetData(query As String, tableName As String) As dsReport
        Dim connectionString As String = TTS.Utilities.GetConnectionString()
        Dim myCommand As New SqlCommand(query)
        Using sqlConnection1 As New SqlConnection(connectionString), da As New SqlDataAdapter
            myCommand.Connection = sqlConnection1
            da.SelectCommand = myCommand
            Using ds As New dsReport
                ' Fill opens the closed connection itself and closes it afterwards, so no explicit
                ' Open is needed; rows go into tableName, which is created if the dataset lacks
                ' it.
                da.Fill(ds, tableName)
                Return ds
            End Using
        End Using

    End Function
End Class
