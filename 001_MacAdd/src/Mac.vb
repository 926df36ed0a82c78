Option Explicit On

Imports System.Management

Public Class Mac

    ''' <summary>
    ''' Stays empty when no IP-enabled adapter is found; Mac2 likewise with only one.
    ''' </summary>
    Private VarMac1 As String = Space(0)
    Private VarMac2 As String = Space(0)
    Private Cont As Integer

    Public ReadOnly Property Mac1() As String
        Get
            Mac1 = VarMac1
        End Get
    End Property

    Public ReadOnly Property Mac2() As String
        Get
            Mac2 = VarMac2
        End Get
    End Property

    Private Sub LeerMac()

        'Obtener lista de adaptadores de red
        Dim clase As ManagementClass
        Dim objeto As ManagementBaseObject
        Dim objetoReco As ManagementObjectCollection
        clase = New ManagementClass("Win32_NetworkAdapterConfiguration")
        objetoReco = clase.GetInstances
        Cont = 0
        'Obtener datos de configuración de todos los adaptadores de red
        For Each objeto In objetoReco
            'verificar que el adaptador de red esté habilitado
            If objeto.Item("IPenabled") = True Then
                'obtener primer mac
                If Cont = 0 Then
                    VarMac1 = CStr(objeto.Item("MacAddress"))
                ElseIf Cont = 1 Then
                    VarMac2 = CStr(objeto.Item("MacAddress"))
                End If
                ' Counting goes on past two, so any later IP-enabled adapter is read but never
                ' kept.
                Cont = Cont + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Addresses are read only once, here, so adapter changes after construction need a new
    ''' instance.
    ''' </summary>
    Public Sub New()

        LeerMac()

    End Sub

End Class
