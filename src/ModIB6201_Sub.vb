' Declares no members; only option and import settings.
Option Explicit On 
Option Compare Binary

Imports System.Data.OleDb
Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Text.Encoding

Module ModIB6201_Sub

End Module
