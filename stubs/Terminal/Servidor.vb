' Stand-in for one Control iD terminal or clock: answers the HTTP API calls that the programs make and
' keeps every object (users, cards, access_logs, templates, rules, faces...) in memory.
Imports System.Globalization
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class Servidor

    Private ReadOnly m_login As String
    Private ReadOnly m_senha As String
    Private ReadOnly m_chave As String
    Private ReadOnly m_objetos As New Dictionary(Of String, List(Of JObject))
    Private ReadOnly m_faces As New SortedDictionary(Of Long, JObject)
    Private ReadOnly m_sessoes As New HashSet(Of String)
    Private ReadOnly m_inicio As Date = Now
    Private m_rede As JObject
    Private m_diferencaRelogio As TimeSpan
    Private m_ouvinte As HttpListener

    ''' <summary>
    ''' The firmware version it reports: an iDClass's whose status the programs read as JSON.
    ''' </summary>
    Public Property Versao As String = "318 - 618"

    ''' <summary>
    ''' An error answer: an HTTP status other than 200 with {"code":…,"error":…}.
    ''' </summary>
    Public Class ErroTerminal
        Inherits Exception
        Public ReadOnly Status As Integer
        Public ReadOnly Codigo As Integer
        Public Sub New(status As Integer, codigo As Integer, mensagem As String)
            MyBase.New(mensagem)
            Me.Status = status
            Me.Codigo = codigo
        End Sub
    End Class

    ''' <summary>
    ''' login and senha open a session, as does chave, the communication key of a REP iDX clock.
    ''' </summary>
    Public Sub New(login As String, senha As String, Optional chave As String = "1")
        m_login = login
        m_senha = senha
        m_chave = chave
    End Sub

    Public Sub Carregar(json As String)
        For Each lista In JObject.Parse(json).Properties()
            Objetos(lista.Name).AddRange(lista.Value.Children(Of JObject)())
        Next
    End Sub

    Public Sub Iniciar(porta As Integer)
        ' The address, mask, gateway and MAC are fixed values here, where a real terminal reports
        ' its own network settings.
        m_rede = New JObject From {{"ip", "127.0.0.1"}, {"netmask", "255.0.0.0"}, {"gateway", "127.0.0.1"}, {"web_server_port", porta}, {"mac", "02:00:00:00:00:01"}}
        m_ouvinte = New HttpListener()
        m_ouvinte.Prefixes.Add($"http://127.0.0.1:{porta}/")
        m_ouvinte.Start()
        Dim atendimento As New Threading.Thread(AddressOf Atender) With {.IsBackground = True}
        atendimento.Start()
    End Sub

    Public Sub Parar()
        m_ouvinte.Close()
    End Sub

    ''' <summary>
    ''' The objects of one kind, as a test or the clock stand-in sees them.
    ''' </summary>
    Public Function Objetos(nome As String) As List(Of JObject)
        SyncLock m_objetos
            If Not m_objetos.ContainsKey(nome) Then m_objetos(nome) = New List(Of JObject)
            Return m_objetos(nome)
        End SyncLock
    End Function

    Private Sub Atender()
        While m_ouvinte.IsListening
            Dim contexto As HttpListenerContext
            Try
                contexto = m_ouvinte.GetContext()
            Catch
                Exit While
            End Try
            Threading.ThreadPool.QueueUserWorkItem(Sub() Responder(contexto))
        End While
    End Sub

    Private Sub Responder(contexto As HttpListenerContext)
        Dim corpo As Byte()
        Using memoria As New IO.MemoryStream()
            contexto.Request.InputStream.CopyTo(memoria)
            corpo = memoria.ToArray()
        End Using
        Dim status As Integer = 200
        Dim resposta As JToken
        Try
            SyncLock m_objetos
                resposta = Tratar(contexto.Request.Url.AbsolutePath.Trim("/"c), contexto.Request.QueryString, corpo)
            End SyncLock
        Catch ex As ErroTerminal
            status = ex.Status
            resposta = New JObject From {{"code", ex.Codigo}, {"error", ex.Message}}
        Catch ex As Exception
            status = 400
            resposta = New JObject From {{"code", 1}, {"error", ex.Message}}
        End Try
        Dim saida = Encoding.UTF8.GetBytes(resposta.ToString(Newtonsoft.Json.Formatting.None))
        contexto.Response.StatusCode = status
        contexto.Response.ContentType = "application/json"
        contexto.Response.ContentLength64 = saida.Length
        contexto.Response.OutputStream.Write(saida, 0, saida.Length)
        contexto.Response.Close()
    End Sub

    Private Function Tratar(acao As String, parametros As Specialized.NameValueCollection, corpo As Byte()) As JToken
        Dim pedido As JObject = If(corpo.Length > 0 AndAlso acao <> "template_extract.fcgi" AndAlso acao <> "template_match.fcgi", JObject.Parse(Encoding.UTF8.GetString(corpo)), New JObject)

        If acao = "login.fcgi" Then
            If If(pedido("key") Is Nothing, CStr(pedido("login")) <> m_login OrElse CStr(pedido("password")) <> m_senha, CStr(pedido("key")) <> m_chave) Then Throw New ErroTerminal(401, 1, "Invalid login or password")
            Dim sessao = Guid.NewGuid().ToString("N")
            m_sessoes.Add(sessao)
            Return New JObject From {{"session", sessao}}
        End If

        If Not m_sessoes.Contains(parametros("session")) Then Throw New ErroTerminal(401, 1, "Invalid session")

        Select Case acao
            Case "logout.fcgi"
                m_sessoes.Remove(parametros("session"))
            Case "set_system_network.fcgi"
                ' Only the stored answer changes: the listener stays on the address and port it
                ' started with, where a real terminal takes on the new network settings.
                m_rede.Merge(pedido)
            Case "system_information.fcgi"
                Dim ligado = Now - m_inicio
                ' The serial is always 0000000001 and online always true, here and in the clock
                ' status below, where a real terminal reports its own serial.
                Return New JObject From {
                    {"uptime", New JObject From {{"days", ligado.Days}, {"hours", ligado.Hours}, {"minutes", ligado.Minutes}, {"seconds", ligado.Seconds}}},
                    {"time", New DateTimeOffset(Now + m_diferencaRelogio).ToUnixTimeSeconds()},
                    {"network", m_rede}, {"serial", "0000000001"}, {"version", Versao}, {"online", True}}
            Case "get_system_information.fcgi"
                Return InformacoesRelogio()
            Case "set_system_time.fcgi"
                m_diferencaRelogio = New Date(CInt(pedido("year")), CInt(pedido("month")), CInt(pedido("day")), CInt(pedido("hour")), CInt(pedido("minute")), CInt(pedido("second"))) - Now
            Case "create_objects.fcgi"
                Return Criar(CStr(pedido("object")), pedido("values").Children(Of JObject)())
            Case "load_objects.fcgi"
                Dim nome = CStr(pedido("object"))
                Return New JObject From {{nome, New JArray(Selecionar(nome, pedido))}}
            Case "modify_objects.fcgi"
                Dim alterados = Selecionar(CStr(pedido("object")), pedido)
                alterados.ForEach(Sub(o) o.Merge(pedido("values"), New JsonMergeSettings With {.MergeNullValueHandling = MergeNullValueHandling.Merge}))
                Return New JObject From {{"changes", alterados.Count}}
            Case "destroy_objects.fcgi"
                Return New JObject From {{"changes", Apagar(CStr(pedido("object")), pedido)}}
            Case "user_hash_password.fcgi"
                Dim sal = Guid.NewGuid().ToString("N")
                Return New JObject From {{"password", Hash(sal & CStr(pedido("password")))}, {"salt", sal}}
            Case "template_extract.fcgi"
                Return ExtrairTemplate(corpo, CInt(parametros("width")), CInt(parametros("height")))
            Case "template_match.fcgi"
                Return CompararTemplates(corpo, {CInt(parametros("size0")), CInt(parametros("size1")), CInt(parametros("size2"))})
            Case "user_set_image_list.fcgi"
                For Each face In pedido("user_images").Children(Of JObject)()
                    m_faces(CLng(face("user_id"))) = New JObject From {{"timestamp", face("timestamp")}, {"image", face("image")}}
                Next
            Case "user_list_images.fcgi"
                Return New JObject From {{"user_ids", New JArray(m_faces.Keys)}}
            Case "user_get_image_list.fcgi"
                Dim ids = pedido("user_ids").Values(Of Long)().Where(Function(id) m_faces.ContainsKey(id))
                Return New JObject From {{"user_images", New JArray(ids.Select(Function(id) New JObject From {{"id", id}, {"image", m_faces(id)("image")}}))}}
            Case "user_get_image.fcgi"
                Dim id = CLng(parametros("user_id"))
                If Not m_faces.ContainsKey(id) Then Throw New ErroTerminal(400, 1, "User image not found")
                Return New JObject From {{"user_id", id}, {"timestamp", m_faces(id)("timestamp")}, {"image", m_faces(id)("image")}}
            Case "user_destroy_image.fcgi"
                If pedido.Value(Of Boolean?)("all") = True Then m_faces.Clear()
                If pedido("user_id") IsNot Nothing Then m_faces.Remove(CLng(pedido("user_id")))
                If pedido("user_ids") IsNot Nothing Then
                    For Each id In pedido("user_ids").Values(Of Long)()
                        m_faces.Remove(id)
                    Next
                End If
            Case Else
                Throw New ErroTerminal(404, 1, "Not found: " & acao)
        End Select
        Return New JObject
    End Function

    ''' <summary>
    ''' A time clock's status: its counters come from its rep_config object (paper in tenths of a
    ''' metre), with a full 300 m roll when it has none; low paper is said only under a tenth left.
    ''' </summary>
    Private Function InformacoesRelogio() As JObject
        Dim relogio As New JObject From {{"coil_size", 3000}, {"coil_left", 3000}, {"cuts", 0}, {"paper_total", 0}, {"facial", False}}
        For Each configuracao In Objetos("rep_config")
            relogio.Merge(configuracao)
        Next
        Dim ligado = CLng((Now - m_inicio).TotalHours)
        Dim restante = CInt(relogio("coil_left"))
        Dim informacoes As New JObject From {
            {"Serial", "0000000001"}, {"UserCount", Objetos("rep_users").Count}, {"TemplateCount", Objetos("rep_templates").Count},
            {"Ticks", ligado}, {"UpTime", ligado}, {"CoilSize", relogio("coil_size")}, {"CoilPaper", restante},
            {"TotalPaper", relogio("paper_total")}, {"Cuts", relogio("cuts")}, {"PaperOK", restante > 0}, {"UsoMemory", 0}, {"UsoMRP", 0},
            {"LastNSR", If(Objetos("rep_afd").Count = 0, 0L, Objetos("rep_afd").Max(Function(r) CLng(r("id"))))}, {"Facial", relogio("facial")}}
        If restante < CInt(relogio("coil_size")) \ 10 Then informacoes("LowPaper") = True
        Return informacoes
    End Function

    Private Function Criar(nome As String, valores As IEnumerable(Of JObject)) As JObject
        Dim lista = Objetos(nome)
        Dim ids As New JArray
        For Each valor In valores
            Dim novo = CType(valor.DeepClone(), JObject)
            Dim id = If(novo("id") Is Nothing, 0L, CLng(novo("id")))
            If id = 0 Then id = If(lista.Count = 0, 0L, lista.Max(Function(o) CLng(o("id")))) + 1
            If lista.Any(Function(o) CLng(o("id")) = id) Then Throw New ErroTerminal(400, 1, $"UNIQUE constraint failed: {nome}.id")
            novo("id") = id
            lista.Add(novo)
            ids.Add(id)
        Next
        Return New JObject From {{"ids", ids}}
    End Function

    ''' <summary>
    ''' Removing users also removes what hangs on them: their cards, templates, rules and faces. Their
    ''' access logs stay, as a terminal keeps them.
    ''' </summary>
    Private Function Apagar(nome As String, pedido As JObject) As Integer
        Dim apagados = Selecionar(nome, pedido)
        Objetos(nome).RemoveAll(Function(o) apagados.Contains(o))
        If nome = "users" Then
            Dim usuarios = apagados.Select(Function(o) CLng(o("id"))).ToList()
            For Each lista In m_objetos.Where(Function(o) o.Key <> "access_logs").Select(Function(o) o.Value)
                lista.RemoveAll(Function(o) o("user_id") IsNot Nothing AndAlso usuarios.Contains(CLng(o("user_id"))))
            Next
            usuarios.ForEach(Sub(id) m_faces.Remove(id))
        End If
        Return apagados.Count
    End Function

    ''' <summary>
    ''' The where forms: {"object":{"field":{"op":value}}}, a plain value meaning equal, a list meaning
    ''' any of them; no where means all.
    ''' </summary>
    Private Function Selecionar(nome As String, pedido As JObject) As List(Of JObject)
        Dim condicoes = TryCast(pedido.SelectToken("where." & nome), JObject)
        Return Objetos(nome).Where(Function(o) condicoes Is Nothing OrElse condicoes.Properties().All(Function(c) Atende(o(c.Name), c.Value))).ToList()
    End Function

    Private Function Atende(valor As JToken, condicao As JToken) As Boolean
        Select Case condicao.Type
            Case JTokenType.Object
                Return CType(condicao, JObject).Properties().All(Function(op) Comparar(valor, op.Name, op.Value))
            Case JTokenType.Array
                Return condicao.Any(Function(item) Comparar(valor, "=", item))
            Case Else
                Return Comparar(valor, "=", condicao)
        End Select
    End Function

    Private Function Comparar(valor As JToken, operador As String, alvo As JToken) As Boolean
        If valor Is Nothing OrElse valor.Type = JTokenType.Null Then Return operador = "!="
        Dim a, b As Decimal
        Dim diferenca As Integer
        If Decimal.TryParse(CStr(valor), NumberStyles.Any, CultureInfo.InvariantCulture, a) AndAlso Decimal.TryParse(CStr(alvo), NumberStyles.Any, CultureInfo.InvariantCulture, b) Then
            diferenca = a.CompareTo(b)
        Else
            diferenca = String.CompareOrdinal(CStr(valor), CStr(alvo))
        End If
        Select Case operador
            Case "=", "==" : Return diferenca = 0
            Case "!=" : Return diferenca <> 0
            Case ">" : Return diferenca > 0
            Case ">=" : Return diferenca >= 0
            Case "<" : Return diferenca < 0
            Case "<=" : Return diferenca <= 0
        End Select
        Throw New ErroTerminal(400, 1, "Invalid operator " & operador)
    End Function

    Private Shared Function Hash(texto As String) As String
        Using sha As SHA256 = SHA256.Create()
            Return BitConverter.ToString(sha.ComputeHash(Encoding.UTF8.GetBytes(texto))).Replace("-", "").ToLowerInvariant()
        End Using
    End Function

    ''' <summary>
    ''' A template is the marker that the programs look for, then the ridge direction in each cell of a
    ''' grid laid over the image (0 to 255 for 0 to 180 degrees, from the grey-level gradients): 16 x 16
    ''' cells, or 4 x 4 when the image has little contrast. The quality, 0 to 100, grows with the
    ''' contrast (the standard deviation of the grey levels).
    ''' </summary>
    Public Shared Function ExtrairTemplate(imagem As Byte(), largura As Integer, altura As Integer) As JObject
        If largura <= 2 OrElse altura <= 2 OrElse imagem.Length < largura * altura Then Throw New ErroTerminal(400, 1, "Invalid image")
        Dim media = imagem.Take(largura * altura).Average(Function(p) CDbl(p))
        Dim desvio = Math.Sqrt(imagem.Take(largura * altura).Average(Function(p) (p - media) ^ 2))
        Dim qualidade = Math.Min(100, CInt(desvio * 2))
        Dim celulas = If(qualidade >= 25, 16, 4)
        Dim template As New List(Of Byte)(Encoding.ASCII.GetBytes("ICRS21"))
        For cy = 0 To celulas - 1
            For cx = 0 To celulas - 1
                Dim gxx, gyy, gxy As Double
                For y = Math.Max(1, cy * altura \ celulas) To Math.Min(altura - 2, (cy + 1) * altura \ celulas - 1)
                    For x = Math.Max(1, cx * largura \ celulas) To Math.Min(largura - 2, (cx + 1) * largura \ celulas - 1)
                        Dim gx = CDbl(imagem(y * largura + x + 1)) - imagem(y * largura + x - 1)
                        Dim gy = CDbl(imagem((y + 1) * largura + x)) - imagem((y - 1) * largura + x)
                        gxx += gx * gx
                        gyy += gy * gy
                        gxy += gx * gy
                    Next
                Next
                Dim direcao = (Math.Atan2(2 * gxy, gxx - gyy) / 2 + Math.PI / 2) / Math.PI
                template.Add(CByte(Math.Min(255, Math.Floor(direcao * 256))))
            Next
        Next
        Return New JObject From {{"quality", qualidade}, {"template", Convert.ToBase64String(template.ToArray())}}
    End Function

    ''' <summary>
    ''' Three templates come from the same finger when they have the same size and their ridge
    ''' directions differ, cell by cell, by 20 steps or less on average; the answer then holds them
    ''' joined (the middle direction of each cell).
    ''' </summary>
    Public Shared Function CompararTemplates(corpo As Byte(), tamanhos As Integer()) As JObject
        Dim templates As New List(Of Byte())
        Dim inicio = 0
        For Each tamanho In tamanhos
            templates.Add(corpo.Skip(inicio).Take(tamanho).ToArray())
            inicio += tamanho
        Next
        Dim distancia = Function(a As Byte, b As Byte) Math.Min(Math.Abs(CInt(a) - b), 256 - Math.Abs(CInt(a) - b))
        Dim mesmoDedo = templates.All(Function(t) t.Length = templates(0).Length AndAlso t.Length > 6) AndAlso
            templates.All(Function(t) Enumerable.Range(6, t.Length - 6).Average(Function(i) distancia(t(i), templates(0)(i))) <= 20)
        If Not mesmoDedo Then Throw New ErroTerminal(400, 1, "Different fingerprints")
        Dim juntado = Enumerable.Range(0, templates(0).Length).Select(Function(i) templates.Select(Function(t) t(i)).OrderBy(Function(b) b).ElementAt(1)).ToArray()
        Return New JObject From {{"template", Convert.ToBase64String(juntado)}}
    End Function

End Class
