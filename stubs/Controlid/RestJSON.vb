' Stand-in for Control iD's SDK: RestJSON, the JSON calls to an iDClass clock, and the status they read.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class RestJSON

    ''' <summary>
    ''' Quality of the last template that the clock extracted.
    ''' </summary>
    Public Shared Property LastQuality As Integer

    ''' <summary>
    ''' Sends corpo to the clock's method at the host and port of url (whatever its scheme) and reads the
    ''' answer as T. The port argument is the clock's usual one; the url's wins.
    ''' </summary>
    Public Shared Function SendJson(Of T)(url As String, metodo As String, sessao As String, porta As Integer, semSessao As Boolean, corpo As Object) As T
        Dim endereco As New Uri(url)
        Dim resposta = Requisicao.Enviar($"http://{endereco.Host}:{endereco.Port}/{metodo}.fcgi?session={sessao}",
                                         If(corpo Is Nothing, New JObject, JObject.FromObject(corpo)), 10000)
        Return resposta.ToObject(Of T)()
    End Function

End Class

''' <summary>
''' One POST of JSON or bytes to the clock; an error answer throws WebException.
''' </summary>
Friend Class Requisicao

    Public Shared Function Enviar(url As String, corpo As Object, tempoLimite As Integer) As JObject
        Dim pedido = CType(Net.WebRequest.Create(url), Net.HttpWebRequest)
        pedido.Method = "POST"
        pedido.Timeout = tempoLimite
        Dim dados = If(TypeOf corpo Is Byte(), CType(corpo, Byte()), Text.Encoding.UTF8.GetBytes(CType(corpo, JObject).ToString(Formatting.None)))
        pedido.ContentType = If(TypeOf corpo Is Byte(), "application/octet-stream", "application/json")
        Using fluxo = pedido.GetRequestStream()
            fluxo.Write(dados, 0, dados.Length)
        End Using
        Using resposta = pedido.GetResponse(), leitor As New IO.StreamReader(resposta.GetResponseStream())
            Return JObject.Parse(leitor.ReadToEnd())
        End Using
    End Function

End Class

Namespace iDClass

    Public Class InfoResult
        Public Property UserCount As Integer
        Public Property TemplateCount As Integer
        Public Property Ticks As Long
        Public Property UpTime As Long
        Public Property CoilPaper As Integer
        Public Property TotalPaper As Integer
        Public Property Cuts As Integer
        Public Property PaperOK As Boolean
        Public Property LowPaper As Boolean?
        Public Property UsoMemory As Integer
        Public Property UsoMRP As Integer
        Public Property LastNSR As Integer
    End Class

End Namespace
