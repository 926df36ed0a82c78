' Stamps a CFDI through the service proxy in mx.com.timbrado.cfdi and is usable from COM. Callers
' set Usuario and Password, which travel as the SOAP AuthenticationHeader, then pass the XML text
' to Timbrar. The raw response string is kept in vCFDI. Every stamp property re-parses that string
' on each read through ExtraerDato, so the results always reflect the last response stored.
Imports System
Imports TimbradoDicom.mx.com.timbrado.cfdi
Imports System.Text

<ComClass()> _
Public Class TimbradoAteb
    Private vUsuario As String = Space(0)
    Private vPassword As String = Space(0)
    Private vError As String = Space(0)
    Private vCFDI As String = Space(0)

    ''' <summary>
    ''' Finds the first case-insensitive occurrence of stBuscar. With Atributo False, it returns the
    ''' text between the next two double quotes, so for UUID="AB-1" and stBuscar "UUID" it returns
    ''' AB-1. With Atributo True, it returns the text after the next "&gt;" up to the following
    ''' "&lt;", so for &lt;DescripcionError&gt;Bad&lt;/DescripcionError&gt; it returns Bad. If
    ''' stBuscar or the closing delimiter is missing, Left gets -1 and raises an error. On Error
    ''' Resume Next skips that assignment, so the result stays Space(0).
    ''' </summary>
    Private Function ExtraerDato(ByVal stTexto As String, ByVal stBuscar As String, Optional ByVal Atributo As Boolean = False) As String
        On Error Resume Next
        Dim inCursor As Integer
        ExtraerDato = Space(0)
        inCursor = InStr(1, stTexto, stBuscar, CompareMethod.Text)
        If inCursor > 0 Then
            stTexto = Mid(stTexto, inCursor)
            If Atributo Then
                inCursor = InStr(1, stTexto, ">", CompareMethod.Text)
            Else
                inCursor = InStr(1, stTexto, Chr(34), CompareMethod.Text)
            End If

            If inCursor > 0 Then
                stTexto = Mid(stTexto, inCursor + 1)
                If Atributo Then
                    inCursor = InStr(1, stTexto, "<", CompareMethod.Text)
                Else
                    inCursor = InStr(1, stTexto, Chr(34), CompareMethod.Text)
                End If

                ExtraerDato = Left(stTexto, inCursor - 1)
            End If
        End If
        On Error GoTo 0
    End Function

    ReadOnly Property SelloSAT() As String
        Get
            SelloSAT = ExtraerDato(vCFDI, "SelloSAT")
        End Get
    End Property
    ReadOnly Property SelloCFD() As String
        Get
            SelloCFD = ExtraerDato(vCFDI, "SelloCFD")
        End Get
    End Property
    ReadOnly Property FechaTimbrado() As String
        Get
            FechaTimbrado = ExtraerDato(vCFDI, "FechaTimbrado")
        End Get
    End Property
    ReadOnly Property UUID() As String
        Get
            UUID = ExtraerDato(vCFDI, "UUID")
        End Get
    End Property
    ReadOnly Property Version() As String
        Get
            ' Searched after the XML declaration, whose own version would be found first.
            Version = ExtraerDato(Mid(vCFDI, InStr(vCFDI, "?>") + 1), "Version")
        End Get
    End Property
    ReadOnly Property noCertificadoSAT() As String
        Get
            noCertificadoSAT = ExtraerDato(vCFDI, "noCertificadoSAT")
        End Get
    End Property
    ReadOnly Property CFDI() As String
        Get
            CFDI = vCFDI
        End Get
    End Property
    ReadOnly Property [eError]() As String
        Get
            Return vError
        End Get
    End Property
    WriteOnly Property Usuario() As String
        Set(Value As String)
            vUsuario = Value
        End Set
    End Property
    WriteOnly Property Password() As String
        Set(Value As String)
            vPassword = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns True on success. A False result leaves the reason in eError, either as the service's
    ''' description text or as full exception text.
    ''' </summary>
    Function Timbrar(ByVal XML As String) As Boolean
        Dim Cabecera As New AuthenticationHeader
        Dim ServicioTimbrado As New Service1
        Dim ErrorCode As Short
        Dim CarBytes As Byte()
        Dim ErrorFound As Boolean = False

        ' The XML text is sent as its UTF-8 bytes.
        CarBytes = Encoding.UTF8.GetBytes(XML)
        Cabecera.UserName = vUsuario
        Cabecera.Password = vPassword

        ServicioTimbrado.AuthenticationHeaderValue = Cabecera
        vError = Space(0)
        Try
            ' The response is stored before it is checked, so CFDI holds it even when it reports
            ' an error code. If GeneraTimbre throws, vCFDI keeps the previous response.
            vCFDI = ServicioTimbrado.GeneraTimbre(CarBytes)
            ' With no Codigo in the response, Val of Space(0) gives 0, which counts as success. A
            ' code too large for Short makes CShort throw, and the Catch handles it.
            ErrorCode = CShort(Val(ExtraerDato(vCFDI, "Codigo")))

            ' For example, Codigo="302" gives 302, which is at least 301, so the call fails and
            ' the description is read from the element text.
            If ErrorCode >= 301 Then
                ErrorFound = True
                vError = ExtraerDato(vCFDI, "DescripcionError", True)
            End If
        Catch Ex As Exception
            ErrorFound = True
            vError = Ex.ToString
        End Try
        Timbrar = Not ErrorFound
    End Function
End Class
