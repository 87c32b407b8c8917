Imports System.IO
Imports RepIDX

''' <summary>
''' RepIDX's public calls, as the larger program calls them, against the clock stand-in.
''' </summary>
Public Class RepComunicacaoTests
    Inherits RelogioTeste

    <Fact>
    Public Sub Receber_registros_depois_do_ultimo_NSR()
        ' Record 1 is type 2 and is not written; only the type 3 record is.
        Carregar("{'rep_afd':[{'id':1,'type':'2','date':'15122025','hour':'0755','pis':'0'},{'id':2,'type':'3','date':'15122025','hour':'0800','pis':'12345678901'}]}")
        Assert.False(Com.ReceberRegistros().Erro)
        ' Line layout: the NSR in 9 digits "000000002", type "3", date "15122025", hour "0800",
        ' then the PIS padded to 12 digits "012345678901".
        Assert.Equal({"0000000023151220250800012345678901"}, File.ReadAllLines(Pasta & "registros.txt"))

        ' A new Comunicacao still knows the last NSR read, so nothing after id 2 is left to
        ' receive.
        Dim retorno = New Comunicacao(1).ReceberRegistros()
        Assert.Equal("Não há registros a receber", retorno.MsgErro)

        ' Only record 3 follows, and registros.txt then holds just that line, without the earlier
        ' one.
        Carregar("{'rep_afd':[{'id':3,'type':'3','date':'16122025','hour':'1200','pis':'10987654321'}]}")
        Assert.False(New Comunicacao(1).ReceberRegistros().Erro)
        Assert.Equal({"0000000033161220251200010987654321"}, File.ReadAllLines(Pasta & "registros.txt"))
    End Sub

    <Fact>
    Public Sub Receber_registros_com_arquivo_de_configuracao_segue_o_NSR_salvo()
        ' With a settings file for equipment 1 in the folder, the second receive still finds
        ' nothing new after the single record.
        EscreverArquivo(Pasta & "000001.cfg", "127.0.0.1", CStr(Com.Configuracao.Porta), "7", "", "", "False", "10", "admin", "admin", "0")
        Carregar("{'rep_afd':[{'id':1,'type':'3','date':'15122025','hour':'0800','pis':'1'}]}")
        Assert.False(New Comunicacao(1).ReceberRegistros().Erro)
        Assert.Equal("Não há registros a receber", New Comunicacao(1).ReceberRegistros().MsgErro)
    End Sub

    <Fact>
    Public Sub Conexao_recusada_pela_chave_ou_sem_relogio()
        ' Key 8 against the clock's key 7 is rejected as a key error. A free port with nothing
        ' listening gives the connection error instead.
        Com.Configuracao.ChaveComunicacao = 8
        Assert.Equal("Erro na chave de comunicação.", Com.EnviarDataHora().MsgErro)
        Com.Configuracao.Porta = PortaLivre()
        Assert.Equal("Houve um erro ao conectar com o equipamento.", Com.EnviarDataHora().MsgErro)
    End Sub

    <Fact>
    Public Sub EnviarConfigs_horario_de_verao_e_data_hora()
        ' The summer time dates reach the clock as yyyy-MM-dd.
        Com.Configuracao.VeraoDataInicio = New Date(2026, 10, 18)
        Com.Configuracao.VeraoDataFim = New Date(2027, 2, 21)
        Assert.False(Com.EnviarConfigs().Erro)
        Dim config = NoRelogio("rep_config").Single()
        Assert.Equal("2026-10-18", CStr(config("dst_start")))
        Assert.Equal("2027-02-21", CStr(config("dst_end")))
        Assert.False(New Comunicacao(1).EnviarDataHora().Erro)
    End Sub

    <Fact>
    Public Sub Status_no_iDX_e_no_iDClass()
        ' The current NSR is the rep_afd id 41. Coil values are in tenths, so 205 reads as 20.5
        ' and 3000 as 300.
        Carregar("{'rep_config':[{'id':1,'coil_size':3000,'coil_left':205,'cuts':12}],'rep_afd':[{'id':41,'date':'15122025','hour':'0800','pis':'1'}]}")
        Dim tabela As DataTable = Nothing
        Assert.False(Com.ReceberStatus(tabela).Erro)
        Assert.Equal("41", tabela.Select("Propriedade = 'NSR Atual'")(0)("Valor"))
        Dim bobina As String = Nothing
        Assert.False(Com.RetornarStatusBobina(bobina).Erro)
        ' The iDX text is formatted with the current culture's decimal separator.
        Assert.Equal($"12 cortes ({20.5} m. de {300} m.)", bobina)
        Dim nsr As Integer
        Assert.False(Com.RetornaUltimoNSREquipamento(nsr).Erro)
        Assert.Equal(41, nsr)

        ' The iDClass path needs a user and password. It reports the remaining coil as "20,5",
        ' marks low paper, and gives the coil in cm.
        modPRINCIPAL.EhModeloRepiDClass = True
        Com.Configuracao.Usuario = "admin"
        Com.Configuracao.Senha = "admin"
        Assert.False(Com.ReceberStatus(tabela).Erro)
        Assert.Equal("20,5", tabela.Select("Propriedade = 'Restante da Bobina (m)'")(0)("Valor"))
        Assert.Equal("Sim", tabela.Select("Propriedade = 'Pouco Papel'")(0)("Valor"))
        Assert.False(Com.RetornarStatusBobina(bobina).Erro)
        Assert.Equal("Pouco Papel, 12 cortes (20,5 cm.)", bobina)

        ' A wrong password ends in the combined user, password and key message.
        Com.Configuracao.Senha = "errada"
        Assert.Equal("Erro ao comunicar. Verifique se usuário, senha e chave de comunicação estão corretos.", Com.ReceberStatus(tabela).MsgErro)
    End Sub

    <Fact>
    Public Sub Enviar_empresa_de_emp_sai()
        ' Fixed-width emp_sai line: "0", then the 14-digit document padded to 71, the address to
        ' 200, the number to 15 and the name to 150. The fields reach the clock trimmed.
        Dim linha = ("0" & "12345678000195").PadRight(71) & "RUA DAS FLORES".PadRight(200) & "123".PadRight(15) & "EMPRESA EXEMPLO LTDA".PadRight(150)
        EscreverArquivo(Pasta & "emp_sai.txt", linha)
        Assert.False(Com.EnviarEmpresa().Erro)
        Dim empregador = NoRelogio("rep_empregador").Single()
        Assert.Equal("12345678000195", CStr(empregador("document")))
        Assert.Equal(1, CInt(empregador("type")))
        Assert.Equal("EMPRESA EXEMPLO LTDA", CStr(empregador("name")))
        Assert.Equal("RUA DAS FLORES", CStr(empregador("address")))
    End Sub

End Class
