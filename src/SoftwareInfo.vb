Option Strict On
Option Explicit On

Imports VMPCL.MyAllAttributesClass
Imports VMPCL.MyAllDLLClass
Imports System.ComponentModel
Imports System.Net.Cache
Imports VMPCL.MyTranslateClass
Imports ProgressDialogTest
Imports System.Security
Imports System.Reflection

Imports Microsoft.VisualBasic.ApplicationServices

Imports System.Runtime.CompilerServices

Public Class SoftwareInfo

    Public Shared ReadOnly Property MyBuyNowLink() As String
        Get
            Return "https://www.plimus.com/jsp/buynow.jsp?contractId=CONTRACT_ID"
        End Get
    End Property

    Public Shared ReadOnly Property CompanyURL() As String
        Get
            Return "http://www.vendor.example"
        End Get
    End Property

    Public Shared ReadOnly Property ContactMail() As String
        Get
            Return "contact@vendor.example"
        End Get
    End Property

    Public Shared ReadOnly Property SupportMail() As String
        Get
            Return "support@vendor.example"
        End Get
    End Property

    Public Shared ReadOnly Property SuggestionMail() As String
        Get
            Return "suggestion@vendor.example"
        End Get
    End Property

    Public Shared ReadOnly Property ProductVersion() As String
        Get
            Dim Assembly As System.Reflection.Assembly
            ' GetExecutingAssembly gives this library's version, not that of the program hosting
            ' it.
            Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Return "v" & Assembly.GetName.Version.ToString(3)
        End Get
    End Property

    Public Shared ReadOnly Property MyCopyright() As String
        Get
            ' This and the next three properties pass through what My.Application.Info reports,
            ' with no fallback or formatting applied here.
            Return My.Application.Info.Copyright
        End Get
    End Property


    Public Shared ReadOnly Property CompanyName() As String
        Get
            Return My.Application.Info.CompanyName
        End Get
    End Property

    Public Shared ReadOnly Property MyDescription() As String
        Get
            Return My.Application.Info.Description
        End Get
    End Property

    Public Shared ReadOnly Property ProductName() As String
        Get
            Return My.Application.Info.ProductName
        End Get
    End Property


End Class
