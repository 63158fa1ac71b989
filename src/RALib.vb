Option Strict Off
Option Explicit On

Imports VBLibrary
Imports CR77Lib
Imports CR77LibLogin
Imports CR77LibView

''' <summary>
''' Fixed-width record of eight fields sized 1, 12, 8, 3, 17, 1, 1 and 1, which gives 44 characters
''' per record.
''' </summary>
Friend Structure TD_PrNorFlDet
    Implements ICloneable

    Public PrNorFlTpFol As VB6FixedString
    Public PrNorFlCodPessoa As VB6FixedString
    Public PrNorFlDtCompet As VB6FixedString
    Public PrNorFlCodRubr As VB6FixedString
    Public PrNorFlValor As VB6FixedString
    Public PrNorFlTpRubr As VB6FixedString
    Public PrNorFlIdIRRF As VB6FixedString
    Public PrNorFlIdINSS As VB6FixedString

    ''' <summary>
    ''' A VB.NET structure cannot declare a parameterless constructor, so this overload exists only
    ''' to run InitializeUDT; the argument's value is ignored.
    ''' </summary>
    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    ''' <summary>
    ''' A structure created without this call leaves every field Nothing, so it has to run before
    ''' any field is read or written.
    ''' </summary>
    Public Sub InitializeUDT()
        PrNorFlTpFol = New VB6FixedString(1)
        PrNorFlCodPessoa = New VB6FixedString(12)
        PrNorFlDtCompet = New VB6FixedString(8)
        PrNorFlCodRubr = New VB6FixedString(3)
        PrNorFlValor = New VB6FixedString(17)
        PrNorFlTpRubr = New VB6FixedString(1)
        PrNorFlIdIRRF = New VB6FixedString(1)
        PrNorFlIdINSS = New VB6FixedString(1)
    End Sub

    Public Function Clone() As TD_PrNorFlDet
        ' Assigning Me copies the structure, and each field is then replaced by its own Clone so
        ' the copy holds its own fixed-string instances rather than the original's.
        Dim b As TD_PrNorFlDet = Me
        b.PrNorFlTpFol = PrNorFlTpFol.Clone()
        b.PrNorFlCodPessoa = PrNorFlCodPessoa.Clone()
        b.PrNorFlDtCompet = PrNorFlDtCompet.Clone()
        b.PrNorFlCodRubr = PrNorFlCodRubr.Clone()
        b.PrNorFlValor = PrNorFlValor.Clone()
        b.PrNorFlTpRubr = PrNorFlTpRubr.Clone()
        b.PrNorFlIdIRRF = PrNorFlIdIRRF.Clone()
        b.PrNorFlIdINSS = PrNorFlIdINSS.Clone()
        Return b
    End Function

    ''' <summary>
    ''' The ICloneable form returns the same typed copy boxed as Object.
    ''' </summary>
    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure

''' <summary>
''' Fixed-width record of nine fields whose sizes add up to 141 characters, with the name field
''' taking 70 of them.
''' </summary>
Friend Structure TD_PrNorCd
    Implements ICloneable

    Public PrNorCdDtAtualiz As VB6FixedString
    Public PrNorCdCodPessoa As VB6FixedString
    Public PrNorCdCPF As VB6FixedString
    Public PrNorCdPIS As VB6FixedString
    Public PrNorCdCateg As VB6FixedString
    Public PrNorCdNome As VB6FixedString
    Public PrNorCdDtNasc As VB6FixedString
    Public PrNorCdDtAdmissao As VB6FixedString
    Public PrNorCdDtDemissao As VB6FixedString

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        PrNorCdDtAtualiz = New VB6FixedString(8)
        PrNorCdCodPessoa = New VB6FixedString(12)
        PrNorCdCPF = New VB6FixedString(14)
        PrNorCdPIS = New VB6FixedString(11)
        PrNorCdCateg = New VB6FixedString(2)
        PrNorCdNome = New VB6FixedString(70)
        PrNorCdDtNasc = New VB6FixedString(8)
        PrNorCdDtAdmissao = New VB6FixedString(8)
        PrNorCdDtDemissao = New VB6FixedString(8)
    End Sub

    Public Function Clone() As TD_PrNorCd
        Dim b As TD_PrNorCd = Me
        b.PrNorCdDtAtualiz = PrNorCdDtAtualiz.Clone()
        b.PrNorCdCodPessoa = PrNorCdCodPessoa.Clone()
        b.PrNorCdCPF = PrNorCdCPF.Clone()
        b.PrNorCdPIS = PrNorCdPIS.Clone()
        b.PrNorCdCateg = PrNorCdCateg.Clone()
        b.PrNorCdNome = PrNorCdNome.Clone()
        b.PrNorCdDtNasc = PrNorCdDtNasc.Clone()
        b.PrNorCdDtAdmissao = PrNorCdDtAdmissao.Clone()
        b.PrNorCdDtDemissao = PrNorCdDtDemissao.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure

''' <summary>
''' Fixed-width record of three fields totalling 56 characters: 8, 3 and 45.
''' </summary>
Friend Structure TD_PrNorTb
    Implements ICloneable

    Public PrNorTbDtAtualiz As VB6FixedString
    Public PrNorTbCodigo As VB6FixedString
    Public PrNorTbDescr As VB6FixedString

    Public Sub New(ByVal dummyArg As Boolean)
        InitializeUDT()
    End Sub

    Public Sub InitializeUDT()
        PrNorTbDtAtualiz = New VB6FixedString(8)
        PrNorTbCodigo = New VB6FixedString(3)
        PrNorTbDescr = New VB6FixedString(45)
    End Sub

    Public Function Clone() As TD_PrNorTb
        Dim b As TD_PrNorTb = Me
        b.PrNorTbDtAtualiz = PrNorTbDtAtualiz.Clone()
        b.PrNorTbCodigo = PrNorTbCodigo.Clone()
        b.PrNorTbDescr = PrNorTbDescr.Clone()
        Return b
    End Function

    Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
        Return Clone()
    End Function
End Structure

Module RALib


    ''' <summary>
    ''' Only BenefExt is assigned here, from the BENEXT resource. It keeps its value after
    ''' RA_fVerificaAcesso erases RA_Rec.
    ''' </summary>
    Public PE_Priv As TD_Privilegio
    ''' <summary>
    ''' Working array that RA_fVerificaAcesso rebuilds on each call and erases before it returns.
    ''' </summary>
    Public RA_Rec() As TD_Recurso

    Public M_dDtIniVig, M_dDtFimVig, M_dDtPagto As Object
    Public I_iIdxMod As Short
    Public P_ModoOperacao As Short
    Public P_CodRetorno As Short
    Public IN68CAD As TD_regIN68Cad
    ''' <summary>
    ''' Returns False when the security lookup reports code 2 or when an error occurs, and True
    ''' otherwise. For a non-admin user it resolves the privilege of seven resources and disables
    ''' the matching FMDI menus and toolbar buttons.
    ''' </summary>
    Public Function RA_fVerificaAcesso() As Boolean

        Dim lLaco, L_iTela As Short

        Dim SegRecurso As CRSegMgr80.RecursoSistema

        On Error GoTo ErrorHandler

        SegRecurso = New CRSegMgr80.RecursoSistema

        RA_fVerificaAcesso = True

        ' A level-0 user skips every check, so all menus and buttons keep their current state and
        ' the result stays True.
        If HSIS.UsrNivel = 0 Then
            '!! Se Admin, habilita todos os recursos

        Else
            ' Only indexes 0 to 6 are filled and read below.
            ReDim RA_Rec(7)

            For lLaco = 0 To 6
                ' Every resource starts with the user's general privilege level. Resources that
                ' the lookup below does not return keep this value.
                RA_Rec(lLaco).Privilegio = HSIS.UsrPrivilegioNivel
                VB6Methods.DoEvents6()
            Next
            VB6Methods.DoEvents6()

            ' The index order matters because the second loop walks the array in this order, so
            ' ROTANUAL at index 0 always sets L_iTela before the other resources are handled.
            RA_Rec(0).CodRecurso = "ROTANUAL" 'SEGURANÇA PARA FAZER PROCESSAMENTO DA ROTINA ANUAL
            RA_Rec(1).CodRecurso = "BENEXT" 'RELATÓRIOS DE BENEFICIOS EXTRAORDINARIOS
            RA_Rec(2).CodRecurso = "DIRF"
            RA_Rec(3).CodRecurso = "COMPREND" 'IMPRIMIR COMPROVANTES
            RA_Rec(4).CodRecurso = "RAIS"
            RA_Rec(5).CodRecurso = "SRF86"
            RA_Rec(6).CodRecurso = "MANAD" 'Leiaute Manad


            With SegRecurso
                .NroModulo = HSIS.NroModulo
                .CodUsuario = HSIS.UsrNome

                'Executar uma buscar para verificar a existencia dos recursos desta TELA

                .BuscaRecurso(6)

                ' Code 2 ends the check with False and leaves every menu untouched.
                If .Retorno = 2 Then
                    RA_fVerificaAcesso = False
                    GoTo SAI
                End If

                ' Code 0 means an item was returned. Each returned item overrides the default
                ' privilege by its ItemID, and IDs outside the seven codes are ignored. The loop
                ' stops at the first nonzero code from BuscaProximo.
                Do While .Retorno = 0
                    Select Case .ItemID
                        Case "ROTANUAL"
                            RA_Rec(0).Privilegio = .PrivilegioIndividual
                        Case "BENEXT"
                            RA_Rec(1).Privilegio = .PrivilegioIndividual
                        Case "DIRF"
                            RA_Rec(2).Privilegio = .PrivilegioIndividual
                        Case "COMPREND"
                            RA_Rec(3).Privilegio = .PrivilegioIndividual
                        Case "RAIS"
                            RA_Rec(4).Privilegio = .PrivilegioIndividual
                        Case "SRF86"
                            RA_Rec(5).Privilegio = .PrivilegioIndividual
                        Case "MANAD"
                            RA_Rec(6).Privilegio = .PrivilegioIndividual

                    End Select

                    .BuscaProximo(6)

                    VB6Methods.DoEvents6()

                Loop

            End With

            For lLaco = 0 To 6
                Select Case RA_Rec(lLaco).CodRecurso
                    Case "ROTANUAL"
                        ' When the annual-routine check fails, the whole annual-routine menu and
                        ' four toolbar buttons are disabled, and L_iTela becomes 1.
                        If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                            FMDI.mnuRotAnuais.Enabled = False
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("BENEF_EXT").Enabled = False
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("DIRF").Enabled = False

                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("COMPR_IR").Enabled = False
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("RAIS").Enabled = False
                            ' With L_iTela = 1, the BENEXT, DIRF, COMPREND and RAIS cases only
                            ' disable their toolbar buttons without checking their own privilege,
                            ' and their mnuRAOpc items are left as they are.
                            L_iTela = 1
                            Exit Select
                        Else
                            L_iTela = 0
                        End If

                    Case "BENEXT"
                        ' This is stored before L_iTela is tested, so PE_Priv.BenefExt is set even
                        ' when the annual routine was denied.
                        PE_Priv.BenefExt = RA_Rec(lLaco).Privilegio

                        If L_iTela = 0 Then
                            If Not CR_f76ChecaUsrPriv(PE_Priv.BenefExt, 1, 1) Then
                                FMDI.mnuRAOpc(0).Enabled = False
                                CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("BENEF_EXT").Enabled = False

                            Else
                                Exit Select
                            End If
                        Else
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("BENEF_EXT").Enabled = False

                            Exit Select
                        End If

                    ' Example: ROTANUAL passes, so L_iTela = 0, but DIRF fails. That disables
                    ' mnuRAOpc items 1, 2 and 3 and the DIRF toolbar button.
                    Case "DIRF"
                        If L_iTela = 0 Then
                            If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                                FMDI.mnuRAOpc(1).Enabled = False
                                CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("DIRF").Enabled = False
                                FMDI.mnuRAOpc(2).Enabled = False
                                FMDI.mnuRAOpc(3).Enabled = False
                            Else
                                Exit Select
                            End If
                        Else
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("DIRF").Enabled = False

                            Exit Select
                        End If

                    Case "COMPREND"
                        If L_iTela = 0 Then
                            If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                                FMDI.mnuRAOpc(5).Enabled = False
                                FMDI.mnuRAOpc(6).Enabled = False
                                CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("COMPR_IR").Enabled = False

                            Else
                                Exit Select
                            End If
                        Else
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("COMPR_IR").Enabled = False

                            Exit Select
                        End If

                    Case "RAIS"
                        If L_iTela = 0 Then
                            If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                                FMDI.mnuRAOpc(8).Enabled = False
                                FMDI.mnuRAOpc(9).Enabled = False
                                CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("RAIS").Enabled = False

                            Else
                                Exit Select
                            End If
                        Else
                            CType(FMDI, VB6Form).Controls6("Toolbar").Buttons("RAIS").Enabled = False

                            Exit Select
                        End If

                    ' SRF86 and MANAD ignore L_iTela, so their menus depend only on their own
                    ' privilege.
                    Case "SRF86"
                        If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                            FMDI.mnuINSRF.Enabled = False
                            FMDI.mnuPRINSS.Enabled = False
                        Else
                            Exit Select
                        End If

                    Case "MANAD"
                        If Not CR_f76ChecaUsrPriv(RA_Rec(lLaco).Privilegio, 1, 1) Then
                            FMDI.mnuManad.Enabled = False
                        Else
                            Exit Select
                        End If
                End Select

                VB6Methods.DoEvents6()
            Next
        End If
' Both the normal path and the error path end here, so the lookup object is released and RA_Rec is
' erased every time.
SAI:

        SegRecurso = Nothing
        VB6ArrayMethods.Erase6(RA_Rec, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        Exit Function

ErrorHandler:

        ' lLaco only receives the dialog's return value, which is not used afterwards.
        lLaco = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verificação de Acesso", vbOKOnly)

        RA_fVerificaAcesso = False

        ' Resume SAI clears the error and runs the cleanup, so a failure still returns False.
        Resume SAI

    End Function

End Module
