' Declares no members; only option and import settings.
Option Explicit On
Option Compare Binary


Imports System.Data.OracleClient
Imports System.Data.SqlClient
Imports System.Text.Encoding

Imports System.Xml.Serialization
Module ModIB6201_副

End Module
