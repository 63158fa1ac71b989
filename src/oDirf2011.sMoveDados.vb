Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Class oDirf2011

    ''' <summary>
    ''' Copies the current row of mvarDset into the member fields and sets mvarRetorno. It is 0 when
    ''' the row was loaded, 1 when there is no recordset or it is at EOF, and 2 when a column read
    ''' or conversion failed. Only the current row is read and the cursor is never moved, so the
    ''' caller advances the recordset between calls. Calling twice without moving reloads the same
    ''' row.
    ''' </summary>
    Private Sub sMoveDados()

        ' Every Fields lookup and every conversion below can raise a runtime error. This handler
        ' turns all of them into mvarRetorno = 2, so no exception reaches the caller.
        On Error GoTo ERRO_LEITURA

        'nRetorno = 1 - sem mais registros, nRetorno = 2 - erro

        If mvarDset Is Nothing Then
            ' A missing recordset is reported with the same 1 as end of data, so callers cannot
            ' tell the two apart from mvarRetorno alone. No member is touched on this path, so all
            ' members keep the values from the previous call.
            mvarRetorno = 1
            Exit Sub
        Else
            ' ADO raises an error when Fields is read while EOF is true. This check must therefore
            ' come before the first field access, or the end of the data would come back as 2
            ' instead of 1.
            If mvarDset.EOF Then
                ' No member is assigned when the recordset is at EOF, so the object still holds
                ' the last row loaded.
                mvarRetorno = 1
                Exit Sub
            End If
            ' Every column follows the same pattern. DBNull is tested first and stored as "" for
            ' text or 0 for numbers, and the value is converted only when present. The test is
            ' required because converting DBNull to String, Double or Integer raises
            ' InvalidCastException, which would end the read with 2. A stored empty string or zero
            ' cannot be told apart from a NULL column afterwards. Every name used with Fields must
            ' be in the recordset's column list, because ADO raises an error for an unknown name.
            If IsDBNull(mvarDset.Fields("drfCodEmpresa").Value) Then
                mdrfCodEmpresa = ""
            Else
                ' The value is assigned without an explicit conversion. Under Option Strict Off it
                ' is converted at run time to the member's type, and a value that cannot be
                ' converted ends the read with 2.
                mdrfCodEmpresa = mvarDset.Fields("drfCodEmpresa").Value
            End If
            If IsDBNull(mvarDset.Fields("drfNroFilial").Value) Then
                mdrfNroFilial = 0
            Else
                ' The conversion to the member's type happens at run time. A non-numeric or
                ' out-of-range value raises an error, and the members after this one are not
                ' assigned.
                mdrfNroFilial = mvarDset.Fields("drfNroFilial").Value
            End If
            'Código da retenção do IRF na DIRF (IRF)
            If IsDBNull(mvarDset.Fields("drfCodRetencao").Value) Then
                mdrfCodRetencao = ""
            Else
                mdrfCodRetencao = mvarDset.Fields("drfCodRetencao").Value
            End If
            'Tipo de pessoa na DIRF (IRF)
            If IsDBNull(mvarDset.Fields("drfTipoPessoa").Value) Then
                ' 0 is used for a NULL person type. Code that checks this member cannot tell a
                ' NULL column from a stored 0.
                mdrfTipoPessoa = 0
            Else
                mdrfTipoPessoa = mvarDset.Fields("drfTipoPessoa").Value
            End If
            'CPF / CNPJ do Beneficiário da Retenção do IRF. (IRF)(numérico)
            If IsDBNull(mvarDset.Fields("drfIdentificacao").Value) Then
                mdrfIdentificacao = ""
            Else
                ' The identification is copied as stored, with no padding or formatting added
                ' here. Any fixed width the return needs must come from the column itself or from
                ' the code that writes the record.
                mdrfIdentificacao = mvarDset.Fields("drfIdentificacao").Value
            End If
            'Nome do Beneficiário da Retenção do IRF (IRF)
            If IsDBNull(mvarDset.Fields("drfNomeBenef").Value) Then
                mdrfNomeBenef = ""
            Else
                mdrfNomeBenef = mvarDset.Fields("drfNomeBenef").Value
            End If
            'Valor Tributável do Rendimento (IRF)
            If IsDBNull(mvarDset.Fields("drfRend01").Value) Then
                ' NULL is stored as 0 for every slot amount. Any sum over the slots therefore
                ' treats a NULL slot as zero.
                mdrfRend01 = 0
            Else
                ' The taxable income, deduction and withheld tax columns of slots 01 through 14
                ' all go through CR77Lib.oLib.CR_fFormataValor. The other amounts further down use
                ' CDbl directly. When adding or moving a column, keep it on the same conversion as
                ' the rest of its group, so amounts of one kind are converted alike. A NULL column
                ' sets 0 without calling the routine, so it never receives DBNull.
                mdrfRend01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend01").Value)
            End If
            'Valor da Contribuição Previdência Oficial (IRF)
            If IsDBNull(mvarDset.Fields("drfDed01").Value) Then
                mdrfDed01 = 0
            Else
                mdrfDed01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed01").Value)
            End If
            'Valor da Contribuição Previdência Privada.(IRF)
            If IsDBNull(mvarDset.Fields("drfDedDp01").Value) Then
                mdrfDedDp01 = 0
            Else
                mdrfDedDp01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp01").Value)
            End If
            'Valor das Previdências Oficiais (IRF)
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic01").Value) Then
                mdrfDedPrevOfic01 = 0
            Else
                mdrfDedPrevOfic01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic01").Value)
            End If
            'Valor da Pensão Alimentícia Judicial (IRF)
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl01").Value) Then
                mdrfDedPensaoAl01 = 0
            Else
                mdrfDedPensaoAl01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl01").Value)
            End If
            'Valor da Previdência Complementar / FAPI (IRF)
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv01").Value) Then
                mdrfDedPrevPriv01 = 0
            Else
                mdrfDedPrevPriv01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv01").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte(IRF)
            If IsDBNull(mvarDset.Fields("drfIR01").Value) Then
                mdrfIR01 = 0
            Else
                ' Each slot is read in a fixed order: income, the five deductions, then withheld
                ' tax. The order does not change the values stored, but after an error it decides
                ' which members already hold the current row. If drfIR01 fails, the identification
                ' members and the six slot-01 members above it are updated. Everything from
                ' drfIR01 on keeps the previous values.
                mdrfIR01 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR01").Value)
            End If
            'Valor Tributável do Rendimento (IRF)
            If IsDBNull(mvarDset.Fields("drfRend02").Value) Then
                ' Slot 02 repeats the seven columns of slot 01 with the suffix 02. The same
                ' seven-column layout continues up to slot 14, 98 columns in all. A new slot needs
                ' all seven columns in the recordset, or the first missing one ends the read with
                ' 2.
                mdrfRend02 = 0
            Else
                mdrfRend02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend02").Value)
            End If
            'Valor da Contribuição Previdência Oficial (IRF)
            If IsDBNull(mvarDset.Fields("drfDed02").Value) Then
                mdrfDed02 = 0
            Else
                mdrfDed02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed02").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp02").Value) Then
                mdrfDedDp02 = 0
            Else
                mdrfDedDp02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp02").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic02").Value) Then
                mdrfDedPrevOfic02 = 0
            Else
                mdrfDedPrevOfic02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic02").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl02").Value) Then
                mdrfDedPensaoAl02 = 0
            Else
                mdrfDedPensaoAl02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl02").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv02").Value) Then
                mdrfDedPrevPriv02 = 0
            Else
                mdrfDedPrevPriv02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv02").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR02").Value) Then
                ' The withheld tax of each slot is read last in that slot. An error in any earlier
                ' column of the slot leaves this member holding the previous row's value.
                mdrfIR02 = 0
            Else
                mdrfIR02 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR02").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend03").Value) Then
                mdrfRend03 = 0
            Else
                mdrfRend03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend03").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed03").Value) Then
                mdrfDed03 = 0
            Else
                mdrfDed03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed03").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp03").Value) Then
                mdrfDedDp03 = 0
            Else
                mdrfDedDp03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp03").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic03").Value) Then
                mdrfDedPrevOfic03 = 0
            Else
                mdrfDedPrevOfic03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic03").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl03").Value) Then
                mdrfDedPensaoAl03 = 0
            Else
                mdrfDedPensaoAl03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl03").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv03").Value) Then
                mdrfDedPrevPriv03 = 0
            Else
                mdrfDedPrevPriv03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv03").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR03").Value) Then
                mdrfIR03 = 0
            Else
                mdrfIR03 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR03").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend04").Value) Then
                mdrfRend04 = 0
            Else
                mdrfRend04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend04").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed04").Value) Then
                mdrfDed04 = 0
            Else
                mdrfDed04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed04").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp04").Value) Then
                mdrfDedDp04 = 0
            Else
                mdrfDedDp04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp04").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic04").Value) Then
                mdrfDedPrevOfic04 = 0
            Else
                mdrfDedPrevOfic04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic04").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl04").Value) Then
                mdrfDedPensaoAl04 = 0
            Else
                mdrfDedPensaoAl04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl04").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv04").Value) Then
                mdrfDedPrevPriv04 = 0
            Else
                mdrfDedPrevPriv04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv04").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR04").Value) Then
                mdrfIR04 = 0
            Else
                mdrfIR04 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR04").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend05").Value) Then
                mdrfRend05 = 0
            Else
                mdrfRend05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend05").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed05").Value) Then
                mdrfDed05 = 0
            Else
                mdrfDed05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed05").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp05").Value) Then
                mdrfDedDp05 = 0
            Else
                mdrfDedDp05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp05").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic05").Value) Then
                mdrfDedPrevOfic05 = 0
            Else
                mdrfDedPrevOfic05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic05").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl05").Value) Then
                mdrfDedPensaoAl05 = 0
            Else
                mdrfDedPensaoAl05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl05").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv05").Value) Then
                mdrfDedPrevPriv05 = 0
            Else
                mdrfDedPrevPriv05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv05").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR05").Value) Then
                mdrfIR05 = 0
            Else
                mdrfIR05 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR05").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend06").Value) Then
                mdrfRend06 = 0
            Else
                mdrfRend06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend06").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed06").Value) Then
                mdrfDed06 = 0
            Else
                mdrfDed06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed06").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp06").Value) Then
                mdrfDedDp06 = 0
            Else
                mdrfDedDp06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp06").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic06").Value) Then
                mdrfDedPrevOfic06 = 0
            Else
                mdrfDedPrevOfic06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic06").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl06").Value) Then
                mdrfDedPensaoAl06 = 0
            Else
                mdrfDedPensaoAl06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl06").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv06").Value) Then
                mdrfDedPrevPriv06 = 0
            Else
                mdrfDedPrevPriv06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv06").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR06").Value) Then
                mdrfIR06 = 0
            Else
                mdrfIR06 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR06").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend07").Value) Then
                mdrfRend07 = 0
            Else
                mdrfRend07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend07").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed07").Value) Then
                mdrfDed07 = 0
            Else
                mdrfDed07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed07").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp07").Value) Then
                mdrfDedDp07 = 0
            Else
                mdrfDedDp07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp07").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic07").Value) Then
                mdrfDedPrevOfic07 = 0
            Else
                mdrfDedPrevOfic07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic07").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl07").Value) Then
                mdrfDedPensaoAl07 = 0
            Else
                mdrfDedPensaoAl07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl07").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv07").Value) Then
                mdrfDedPrevPriv07 = 0
            Else
                mdrfDedPrevPriv07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv07").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR07").Value) Then
                mdrfIR07 = 0
            Else
                mdrfIR07 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR07").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend08").Value) Then
                mdrfRend08 = 0
            Else
                mdrfRend08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend08").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed08").Value) Then
                mdrfDed08 = 0
            Else
                mdrfDed08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed08").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp08").Value) Then
                mdrfDedDp08 = 0
            Else
                mdrfDedDp08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp08").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic08").Value) Then
                mdrfDedPrevOfic08 = 0
            Else
                mdrfDedPrevOfic08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic08").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl08").Value) Then
                mdrfDedPensaoAl08 = 0
            Else
                mdrfDedPensaoAl08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl08").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv08").Value) Then
                mdrfDedPrevPriv08 = 0
            Else
                mdrfDedPrevPriv08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv08").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR08").Value) Then
                mdrfIR08 = 0
            Else
                mdrfIR08 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR08").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend09").Value) Then
                mdrfRend09 = 0
            Else
                mdrfRend09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend09").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed09").Value) Then
                mdrfDed09 = 0
            Else
                mdrfDed09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed09").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp09").Value) Then
                mdrfDedDp09 = 0
            Else
                mdrfDedDp09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp09").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic09").Value) Then
                mdrfDedPrevOfic09 = 0
            Else
                mdrfDedPrevOfic09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic09").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl09").Value) Then
                mdrfDedPensaoAl09 = 0
            Else
                mdrfDedPensaoAl09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl09").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv09").Value) Then
                mdrfDedPrevPriv09 = 0
            Else
                mdrfDedPrevPriv09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv09").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR09").Value) Then
                mdrfIR09 = 0
            Else
                mdrfIR09 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR09").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend10").Value) Then
                mdrfRend10 = 0
            Else
                mdrfRend10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend10").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed10").Value) Then
                mdrfDed10 = 0
            Else
                mdrfDed10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed10").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp10").Value) Then
                mdrfDedDp10 = 0
            Else
                mdrfDedDp10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp10").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic10").Value) Then
                mdrfDedPrevOfic10 = 0
            Else
                mdrfDedPrevOfic10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic10").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl10").Value) Then
                mdrfDedPensaoAl10 = 0
            Else
                mdrfDedPensaoAl10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl10").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv10").Value) Then
                mdrfDedPrevPriv10 = 0
            Else
                mdrfDedPrevPriv10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv10").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR10").Value) Then
                mdrfIR10 = 0
            Else
                mdrfIR10 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR10").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend11").Value) Then
                mdrfRend11 = 0
            Else
                mdrfRend11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend11").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed11").Value) Then
                mdrfDed11 = 0
            Else
                mdrfDed11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed11").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp11").Value) Then
                mdrfDedDp11 = 0
            Else
                mdrfDedDp11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp11").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic11").Value) Then
                mdrfDedPrevOfic11 = 0
            Else
                mdrfDedPrevOfic11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic11").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl11").Value) Then
                mdrfDedPensaoAl11 = 0
            Else
                mdrfDedPensaoAl11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl11").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv11").Value) Then
                mdrfDedPrevPriv11 = 0
            Else
                mdrfDedPrevPriv11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv11").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR11").Value) Then
                mdrfIR11 = 0
            Else
                mdrfIR11 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR11").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend12").Value) Then
                mdrfRend12 = 0
            Else
                mdrfRend12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend12").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed12").Value) Then
                mdrfDed12 = 0
            Else
                mdrfDed12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed12").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp12").Value) Then
                mdrfDedDp12 = 0
            Else
                mdrfDedDp12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp12").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic12").Value) Then
                mdrfDedPrevOfic12 = 0
            Else
                mdrfDedPrevOfic12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic12").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl12").Value) Then
                mdrfDedPensaoAl12 = 0
            Else
                mdrfDedPensaoAl12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl12").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv12").Value) Then
                mdrfDedPrevPriv12 = 0
            Else
                mdrfDedPrevPriv12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv12").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR12").Value) Then
                mdrfIR12 = 0
            Else
                mdrfIR12 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR12").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend13").Value) Then
                ' Slots 13 and 14 are read exactly like slots 01 to 12. This method gives them no
                ' special handling, so any difference in meaning is decided by the code that uses
                ' the members.
                mdrfRend13 = 0
            Else
                mdrfRend13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend13").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed13").Value) Then
                mdrfDed13 = 0
            Else
                mdrfDed13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed13").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp13").Value) Then
                mdrfDedDp13 = 0
            Else
                mdrfDedDp13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp13").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic13").Value) Then
                mdrfDedPrevOfic13 = 0
            Else
                mdrfDedPrevOfic13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic13").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl13").Value) Then
                mdrfDedPensaoAl13 = 0
            Else
                mdrfDedPensaoAl13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl13").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv13").Value) Then
                mdrfDedPrevPriv13 = 0
            Else
                mdrfDedPrevPriv13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv13").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR13").Value) Then
                mdrfIR13 = 0
            Else
                mdrfIR13 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR13").Value)
            End If
            'Valor Tributável do Rendimento
            If IsDBNull(mvarDset.Fields("drfRend14").Value) Then
                mdrfRend14 = 0
            Else
                mdrfRend14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfRend14").Value)
            End If
            'Valor da Contribuição Previdência Oficial
            If IsDBNull(mvarDset.Fields("drfDed14").Value) Then
                mdrfDed14 = 0
            Else
                mdrfDed14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDed14").Value)
            End If
            'Valor da Contribuição Previdência Privada.
            If IsDBNull(mvarDset.Fields("drfDedDp14").Value) Then
                mdrfDedDp14 = 0
            Else
                mdrfDedDp14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedDp14").Value)
            End If
            'Valor das Previdências Oficiais
            If IsDBNull(mvarDset.Fields("drfDedPrevOfic14").Value) Then
                mdrfDedPrevOfic14 = 0
            Else
                mdrfDedPrevOfic14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevOfic14").Value)
            End If
            'Valor da Pensão Alimentícia Judicial
            If IsDBNull(mvarDset.Fields("drfDedPensaoAl14").Value) Then
                mdrfDedPensaoAl14 = 0
            Else
                mdrfDedPensaoAl14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPensaoAl14").Value)
            End If
            'Valor da Previdência Complementar / FAPI
            If IsDBNull(mvarDset.Fields("drfDedPrevPriv14").Value) Then
                mdrfDedPrevPriv14 = 0
            Else
                mdrfDedPrevPriv14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfDedPrevPriv14").Value)
            End If
            'Valor do Imposto sobre a Renda Retido na Fonte
            If IsDBNull(mvarDset.Fields("drfIR14").Value) Then
                mdrfIR14 = 0
            Else
                mdrfIR14 = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("drfIR14").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto01").Value) Then
                ' The per-diem, contract-termination, vacation-bonus and pension groups each have
                ' 14 slots, suffixed 01 to 14. They follow the same NULL-to-0 rule as the slot
                ' amounts above.
                mdrfDiariasAjudaCusto01 = 0
            Else
                ' From here on, amounts are converted with CDbl instead of CR_fFormataValor. CDbl
                ' accepts numeric values and numeric text. Text is parsed with the current
                ' culture's separators, so the same text can give different numbers on machines
                ' with different regional settings.
                mdrfDiariasAjudaCusto01 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto01").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto02").Value) Then
                mdrfDiariasAjudaCusto02 = 0
            Else
                mdrfDiariasAjudaCusto02 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto02").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto03").Value) Then
                mdrfDiariasAjudaCusto03 = 0
            Else
                mdrfDiariasAjudaCusto03 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto03").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto04").Value) Then
                mdrfDiariasAjudaCusto04 = 0
            Else
                mdrfDiariasAjudaCusto04 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto04").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto05").Value) Then
                mdrfDiariasAjudaCusto05 = 0
            Else
                mdrfDiariasAjudaCusto05 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto05").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto06").Value) Then
                mdrfDiariasAjudaCusto06 = 0
            Else
                mdrfDiariasAjudaCusto06 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto06").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto07").Value) Then
                mdrfDiariasAjudaCusto07 = 0
            Else
                mdrfDiariasAjudaCusto07 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto07").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto08").Value) Then
                mdrfDiariasAjudaCusto08 = 0
            Else
                mdrfDiariasAjudaCusto08 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto08").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto09").Value) Then
                mdrfDiariasAjudaCusto09 = 0
            Else
                mdrfDiariasAjudaCusto09 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto09").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto10").Value) Then
                mdrfDiariasAjudaCusto10 = 0
            Else
                mdrfDiariasAjudaCusto10 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto10").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto11").Value) Then
                mdrfDiariasAjudaCusto11 = 0
            Else
                mdrfDiariasAjudaCusto11 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto11").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto12").Value) Then
                mdrfDiariasAjudaCusto12 = 0
            Else
                mdrfDiariasAjudaCusto12 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto12").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto13").Value) Then
                mdrfDiariasAjudaCusto13 = 0
            Else
                mdrfDiariasAjudaCusto13 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto13").Value)
            End If
            'Valor diárias e ajudas de custo
            If IsDBNull(mvarDset.Fields("drfDiariasAjudaCusto14").Value) Then
                mdrfDiariasAjudaCusto14 = 0
            Else
                mdrfDiariasAjudaCusto14 = CDbl(mvarDset.Fields("drfDiariasAjudaCusto14").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab01").Value) Then
                ' The termination group has the same 14-slot layout. All 14 columns must exist in
                ' the recordset, even when they are NULL.
                mdrfIndenRescContrTrab01 = 0
            Else
                mdrfIndenRescContrTrab01 = CDbl(mvarDset.Fields("drfIndenRescContrTrab01").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab02").Value) Then
                mdrfIndenRescContrTrab02 = 0
            Else
                mdrfIndenRescContrTrab02 = CDbl(mvarDset.Fields("drfIndenRescContrTrab02").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab03").Value) Then
                mdrfIndenRescContrTrab03 = 0
            Else
                mdrfIndenRescContrTrab03 = CDbl(mvarDset.Fields("drfIndenRescContrTrab03").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab04").Value) Then
                mdrfIndenRescContrTrab04 = 0
            Else
                mdrfIndenRescContrTrab04 = CDbl(mvarDset.Fields("drfIndenRescContrTrab04").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab05").Value) Then
                mdrfIndenRescContrTrab05 = 0
            Else
                mdrfIndenRescContrTrab05 = CDbl(mvarDset.Fields("drfIndenRescContrTrab05").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab06").Value) Then
                mdrfIndenRescContrTrab06 = 0
            Else
                mdrfIndenRescContrTrab06 = CDbl(mvarDset.Fields("drfIndenRescContrTrab06").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab07").Value) Then
                mdrfIndenRescContrTrab07 = 0
            Else
                mdrfIndenRescContrTrab07 = CDbl(mvarDset.Fields("drfIndenRescContrTrab07").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab08").Value) Then
                mdrfIndenRescContrTrab08 = 0
            Else
                mdrfIndenRescContrTrab08 = CDbl(mvarDset.Fields("drfIndenRescContrTrab08").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab09").Value) Then
                mdrfIndenRescContrTrab09 = 0
            Else
                mdrfIndenRescContrTrab09 = CDbl(mvarDset.Fields("drfIndenRescContrTrab09").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab10").Value) Then
                mdrfIndenRescContrTrab10 = 0
            Else
                mdrfIndenRescContrTrab10 = CDbl(mvarDset.Fields("drfIndenRescContrTrab10").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab11").Value) Then
                mdrfIndenRescContrTrab11 = 0
            Else
                mdrfIndenRescContrTrab11 = CDbl(mvarDset.Fields("drfIndenRescContrTrab11").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab12").Value) Then
                mdrfIndenRescContrTrab12 = 0
            Else
                mdrfIndenRescContrTrab12 = CDbl(mvarDset.Fields("drfIndenRescContrTrab12").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab13").Value) Then
                mdrfIndenRescContrTrab13 = 0
            Else
                mdrfIndenRescContrTrab13 = CDbl(mvarDset.Fields("drfIndenRescContrTrab13").Value)
            End If
            'Valor indenizações por rescisões de contratos de trabalho e adesões a PDV's
            If IsDBNull(mvarDset.Fields("drfIndenRescContrTrab14").Value) Then
                mdrfIndenRescContrTrab14 = 0
            Else
                mdrfIndenRescContrTrab14 = CDbl(mvarDset.Fields("drfIndenRescContrTrab14").Value)
            End If

            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario01").Value) Then
                ' The vacation-bonus group is read like the groups above. A non-numeric value in
                ' any of the 14 slots ends the read with 2, and the later groups keep their
                ' previous values.
                mdrfAbonoPecuniario01 = 0
            Else
                mdrfAbonoPecuniario01 = CDbl(mvarDset.Fields("drfAbonoPecuniario01").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario02").Value) Then
                mdrfAbonoPecuniario02 = 0
            Else
                mdrfAbonoPecuniario02 = CDbl(mvarDset.Fields("drfAbonoPecuniario02").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario03").Value) Then
                mdrfAbonoPecuniario03 = 0
            Else
                mdrfAbonoPecuniario03 = CDbl(mvarDset.Fields("drfAbonoPecuniario03").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario04").Value) Then
                mdrfAbonoPecuniario04 = 0
            Else
                mdrfAbonoPecuniario04 = CDbl(mvarDset.Fields("drfAbonoPecuniario04").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario05").Value) Then
                mdrfAbonoPecuniario05 = 0
            Else
                mdrfAbonoPecuniario05 = CDbl(mvarDset.Fields("drfAbonoPecuniario05").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario06").Value) Then
                mdrfAbonoPecuniario06 = 0
            Else
                mdrfAbonoPecuniario06 = CDbl(mvarDset.Fields("drfAbonoPecuniario06").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario07").Value) Then
                mdrfAbonoPecuniario07 = 0
            Else
                mdrfAbonoPecuniario07 = CDbl(mvarDset.Fields("drfAbonoPecuniario07").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario08").Value) Then
                mdrfAbonoPecuniario08 = 0
            Else
                mdrfAbonoPecuniario08 = CDbl(mvarDset.Fields("drfAbonoPecuniario08").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario09").Value) Then
                mdrfAbonoPecuniario09 = 0
            Else
                mdrfAbonoPecuniario09 = CDbl(mvarDset.Fields("drfAbonoPecuniario09").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario10").Value) Then
                mdrfAbonoPecuniario10 = 0
            Else
                mdrfAbonoPecuniario10 = CDbl(mvarDset.Fields("drfAbonoPecuniario10").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario11").Value) Then
                mdrfAbonoPecuniario11 = 0
            Else
                mdrfAbonoPecuniario11 = CDbl(mvarDset.Fields("drfAbonoPecuniario11").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario12").Value) Then
                mdrfAbonoPecuniario12 = 0
            Else
                mdrfAbonoPecuniario12 = CDbl(mvarDset.Fields("drfAbonoPecuniario12").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario13").Value) Then
                mdrfAbonoPecuniario13 = 0
            Else
                mdrfAbonoPecuniario13 = CDbl(mvarDset.Fields("drfAbonoPecuniario13").Value)
            End If
            'Valor do abono pecuniário de férias
            If IsDBNull(mvarDset.Fields("drfAbonoPecuniario14").Value) Then
                mdrfAbonoPecuniario14 = 0
            Else
                mdrfAbonoPecuniario14 = CDbl(mvarDset.Fields("drfAbonoPecuniario14").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor01").Value) Then
                ' The pension group is the last 14-slot group before the single-column amounts.
                mdrfPensaoAposRefor01 = 0
            Else
                mdrfPensaoAposRefor01 = CDbl(mvarDset.Fields("drfPensaoAposRefor01").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor02").Value) Then
                mdrfPensaoAposRefor02 = 0
            Else
                mdrfPensaoAposRefor02 = CDbl(mvarDset.Fields("drfPensaoAposRefor02").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor03").Value) Then
                mdrfPensaoAposRefor03 = 0
            Else
                mdrfPensaoAposRefor03 = CDbl(mvarDset.Fields("drfPensaoAposRefor03").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor04").Value) Then
                mdrfPensaoAposRefor04 = 0
            Else
                mdrfPensaoAposRefor04 = CDbl(mvarDset.Fields("drfPensaoAposRefor04").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor05").Value) Then
                mdrfPensaoAposRefor05 = 0
            Else
                mdrfPensaoAposRefor05 = CDbl(mvarDset.Fields("drfPensaoAposRefor05").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor06").Value) Then
                mdrfPensaoAposRefor06 = 0
            Else
                mdrfPensaoAposRefor06 = CDbl(mvarDset.Fields("drfPensaoAposRefor06").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor07").Value) Then
                mdrfPensaoAposRefor07 = 0
            Else
                mdrfPensaoAposRefor07 = CDbl(mvarDset.Fields("drfPensaoAposRefor07").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor08").Value) Then
                mdrfPensaoAposRefor08 = 0
            Else
                mdrfPensaoAposRefor08 = CDbl(mvarDset.Fields("drfPensaoAposRefor08").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor09").Value) Then
                mdrfPensaoAposRefor09 = 0
            Else
                mdrfPensaoAposRefor09 = CDbl(mvarDset.Fields("drfPensaoAposRefor09").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor10").Value) Then
                mdrfPensaoAposRefor10 = 0
            Else
                mdrfPensaoAposRefor10 = CDbl(mvarDset.Fields("drfPensaoAposRefor10").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor11").Value) Then
                mdrfPensaoAposRefor11 = 0
            Else
                mdrfPensaoAposRefor11 = CDbl(mvarDset.Fields("drfPensaoAposRefor11").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor12").Value) Then
                mdrfPensaoAposRefor12 = 0
            Else
                mdrfPensaoAposRefor12 = CDbl(mvarDset.Fields("drfPensaoAposRefor12").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor13").Value) Then
                mdrfPensaoAposRefor13 = 0
            Else
                mdrfPensaoAposRefor13 = CDbl(mvarDset.Fields("drfPensaoAposRefor13").Value)
            End If
            'Valor das pensões / aposentadorias / reforma
            If IsDBNull(mvarDset.Fields("drfPensaoAposRefor14").Value) Then
                mdrfPensaoAposRefor14 = 0
            Else
                mdrfPensaoAposRefor14 = CDbl(mvarDset.Fields("drfPensaoAposRefor14").Value)
            End If
            'Valor dos lucros, dividendos e outras rendas pagos a titular do membro, sócio ou acionista de
            'empresas ou entidades fechadas
            If IsDBNull(mvarDset.Fields("drfLucrosDividPagos1996").Value) Then
                ' Unlike the groups around it, this amount and the next one each have a single
                ' column rather than 14 slots. Each holds one value for the whole record.
                mdrfLucrosDividPagos1996 = 0
            Else
                mdrfLucrosDividPagos1996 = CDbl(mvarDset.Fields("drfLucrosDividPagos1996").Value)
            End If
            'Valor dos pagamentos efetuados a titular de empresa individual ou pessoa integrante de órgão de administração de empresa ou entidade
            If IsDBNull(mvarDset.Fields("drfVlrPagTitualSocioEPP").Value) Then
                ' The column name is spelled drfVlrPagTitualSocioEPP. The recordset must use that
                ' exact name, or the read ends with 2.
                mdrfVlrPagTitualSocioEPP = 0
            Else
                mdrfVlrPagTitualSocioEPP = CDbl(mvarDset.Fields("drfVlrPagTitualSocioEPP").Value)
            End If

            '################################## Isentos - Contagem variável #####################################
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentosDenom").Value) Then
                ' There is one denomination column for the 14 exempt slots below. NULL stores "",
                ' as with the other text members.
                mdrfOutrRendIsentosDenom = ""
            Else
                ' Assigned through the same run-time conversion as the other text members.
                mdrfOutrRendIsentosDenom = mvarDset.Fields("drfOutrRendIsentosDenom").Value
            End If

            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos01").Value) Then
                ' The exempt group uses the 14-slot layout and CDbl. A NULL slot stores 0, so a
                ' record with only the denomination filled still loads with 0 in every slot.
                mdrfOutrRendIsentos01 = 0
            Else
                mdrfOutrRendIsentos01 = CDbl(mvarDset.Fields("drfOutrRendIsentos01").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos02").Value) Then
                mdrfOutrRendIsentos02 = 0
            Else
                mdrfOutrRendIsentos02 = CDbl(mvarDset.Fields("drfOutrRendIsentos02").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos03").Value) Then
                mdrfOutrRendIsentos03 = 0
            Else
                mdrfOutrRendIsentos03 = CDbl(mvarDset.Fields("drfOutrRendIsentos03").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos04").Value) Then
                mdrfOutrRendIsentos04 = 0
            Else
                mdrfOutrRendIsentos04 = CDbl(mvarDset.Fields("drfOutrRendIsentos04").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos05").Value) Then
                mdrfOutrRendIsentos05 = 0
            Else
                mdrfOutrRendIsentos05 = CDbl(mvarDset.Fields("drfOutrRendIsentos05").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos06").Value) Then
                mdrfOutrRendIsentos06 = 0
            Else
                mdrfOutrRendIsentos06 = CDbl(mvarDset.Fields("drfOutrRendIsentos06").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos07").Value) Then
                mdrfOutrRendIsentos07 = 0
            Else
                mdrfOutrRendIsentos07 = CDbl(mvarDset.Fields("drfOutrRendIsentos07").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos08").Value) Then
                mdrfOutrRendIsentos08 = 0
            Else
                mdrfOutrRendIsentos08 = CDbl(mvarDset.Fields("drfOutrRendIsentos08").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos09").Value) Then
                mdrfOutrRendIsentos09 = 0
            Else
                mdrfOutrRendIsentos09 = CDbl(mvarDset.Fields("drfOutrRendIsentos09").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos10").Value) Then
                mdrfOutrRendIsentos10 = 0
            Else
                mdrfOutrRendIsentos10 = CDbl(mvarDset.Fields("drfOutrRendIsentos10").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos11").Value) Then
                mdrfOutrRendIsentos11 = 0
            Else
                mdrfOutrRendIsentos11 = CDbl(mvarDset.Fields("drfOutrRendIsentos11").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos12").Value) Then
                mdrfOutrRendIsentos12 = 0
            Else
                mdrfOutrRendIsentos12 = CDbl(mvarDset.Fields("drfOutrRendIsentos12").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos13").Value) Then
                mdrfOutrRendIsentos13 = 0
            Else
                mdrfOutrRendIsentos13 = CDbl(mvarDset.Fields("drfOutrRendIsentos13").Value)
            End If
            'Valor de outros rendimentos isentos1 item 5
            If IsDBNull(mvarDset.Fields("drfOutrRendIsentos14").Value) Then
                mdrfOutrRendIsentos14 = 0
            Else
                ' The exempt group ends with slot 14. The medical-resident group follows and is
                ' read only if every exempt column converted.
                mdrfOutrRendIsentos14 = CDbl(mvarDset.Fields("drfOutrRendIsentos14").Value)
            End If

            '################################## Médico residente - Contagem variável #####################################
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente01").Value) Then
                ' The medical-resident group has 14 slots with the same NULL-to-0 rule and CDbl
                ' conversion as the exempt group.
                mdrfMedicoResidente01 = 0
            Else
                mdrfMedicoResidente01 = CDbl(mvarDset.Fields("drfMedicoResidente01").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente02").Value) Then
                mdrfMedicoResidente02 = 0
            Else
                mdrfMedicoResidente02 = CDbl(mvarDset.Fields("drfMedicoResidente02").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente03").Value) Then
                mdrfMedicoResidente03 = 0
            Else
                mdrfMedicoResidente03 = CDbl(mvarDset.Fields("drfMedicoResidente03").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente04").Value) Then
                mdrfMedicoResidente04 = 0
            Else
                mdrfMedicoResidente04 = CDbl(mvarDset.Fields("drfMedicoResidente04").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente05").Value) Then
                mdrfMedicoResidente05 = 0
            Else
                mdrfMedicoResidente05 = CDbl(mvarDset.Fields("drfMedicoResidente05").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente06").Value) Then
                mdrfMedicoResidente06 = 0
            Else
                mdrfMedicoResidente06 = CDbl(mvarDset.Fields("drfMedicoResidente06").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente07").Value) Then
                mdrfMedicoResidente07 = 0
            Else
                mdrfMedicoResidente07 = CDbl(mvarDset.Fields("drfMedicoResidente07").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente08").Value) Then
                mdrfMedicoResidente08 = 0
            Else
                mdrfMedicoResidente08 = CDbl(mvarDset.Fields("drfMedicoResidente08").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente09").Value) Then
                mdrfMedicoResidente09 = 0
            Else
                mdrfMedicoResidente09 = CDbl(mvarDset.Fields("drfMedicoResidente09").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente10").Value) Then
                mdrfMedicoResidente10 = 0
            Else
                mdrfMedicoResidente10 = CDbl(mvarDset.Fields("drfMedicoResidente10").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente11").Value) Then
                mdrfMedicoResidente11 = 0
            Else
                mdrfMedicoResidente11 = CDbl(mvarDset.Fields("drfMedicoResidente11").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente12").Value) Then
                mdrfMedicoResidente12 = 0
            Else
                mdrfMedicoResidente12 = CDbl(mvarDset.Fields("drfMedicoResidente12").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente13").Value) Then
                mdrfMedicoResidente13 = 0
            Else
                mdrfMedicoResidente13 = CDbl(mvarDset.Fields("drfMedicoResidente13").Value)
            End If
            'Valor de rendimentos pagos pela União ao médico-residente
            If IsDBNull(mvarDset.Fields("drfMedicoResidente14").Value) Then
                mdrfMedicoResidente14 = 0
            Else
                mdrfMedicoResidente14 = CDbl(mvarDset.Fields("drfMedicoResidente14").Value)
            End If

            '################################## Valor de rendimentos pagos pela CBF aos denominados árbitros - Contagem variável fixa #####################################
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa01").Value) Then
                ' The members and columns are named VoluntarioFifa, while the comments here
                ' describe payments by the CBF. The names used with Fields are what must match the
                ' recordset.
                mdrfVoluntarioFifa01 = 0
            Else
                mdrfVoluntarioFifa01 = CDbl(mvarDset.Fields("drfVoluntarioFifa01").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa02").Value) Then
                mdrfVoluntarioFifa02 = 0
            Else
                mdrfVoluntarioFifa02 = CDbl(mvarDset.Fields("drfVoluntarioFifa02").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa03").Value) Then
                mdrfVoluntarioFifa03 = 0
            Else
                mdrfVoluntarioFifa03 = CDbl(mvarDset.Fields("drfVoluntarioFifa03").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa04").Value) Then
                mdrfVoluntarioFifa04 = 0
            Else
                mdrfVoluntarioFifa04 = CDbl(mvarDset.Fields("drfVoluntarioFifa04").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa05").Value) Then
                mdrfVoluntarioFifa05 = 0
            Else
                mdrfVoluntarioFifa05 = CDbl(mvarDset.Fields("drfVoluntarioFifa05").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa06").Value) Then
                mdrfVoluntarioFifa06 = 0
            Else
                mdrfVoluntarioFifa06 = CDbl(mvarDset.Fields("drfVoluntarioFifa06").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa07").Value) Then
                mdrfVoluntarioFifa07 = 0
            Else
                mdrfVoluntarioFifa07 = CDbl(mvarDset.Fields("drfVoluntarioFifa07").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa08").Value) Then
                mdrfVoluntarioFifa08 = 0
            Else
                mdrfVoluntarioFifa08 = CDbl(mvarDset.Fields("drfVoluntarioFifa08").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa09").Value) Then
                mdrfVoluntarioFifa09 = 0
            Else
                mdrfVoluntarioFifa09 = CDbl(mvarDset.Fields("drfVoluntarioFifa09").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa10").Value) Then
                mdrfVoluntarioFifa10 = 0
            Else
                mdrfVoluntarioFifa10 = CDbl(mvarDset.Fields("drfVoluntarioFifa10").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa11").Value) Then
                mdrfVoluntarioFifa11 = 0
            Else
                mdrfVoluntarioFifa11 = CDbl(mvarDset.Fields("drfVoluntarioFifa11").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa12").Value) Then
                mdrfVoluntarioFifa12 = 0
            Else
                mdrfVoluntarioFifa12 = CDbl(mvarDset.Fields("drfVoluntarioFifa12").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa13").Value) Then
                mdrfVoluntarioFifa13 = 0
            Else
                mdrfVoluntarioFifa13 = CDbl(mvarDset.Fields("drfVoluntarioFifa13").Value)
            End If
            'Valor de Rendimento Pago pela CBF
            If IsDBNull(mvarDset.Fields("drfVoluntarioFifa14").Value) Then
                mdrfVoluntarioFifa14 = 0
            Else
                ' The CBF group is the last slot group. Only the person code and registration
                ' number remain after it.
                mdrfVoluntarioFifa14 = CDbl(mvarDset.Fields("drfVoluntarioFifa14").Value)
            End If


            'Código da Pessoa (IRF)
            If IsDBNull(mvarDset.Fields("drfCodPessoa").Value) Then
                ' 0 stands for a NULL person code, so a stored code of 0 looks the same.
                mdrfCodPessoa = 0
            Else
                ' CInt rounds a fractional value to the nearest integer, with halves going to the
                ' even neighbour: 2.5 becomes 2 and 3.5 becomes 4. A value above 2147483647 or
                ' below -2147483648 raises an overflow, which ends the read with 2.
                mdrfCodPessoa = CInt(mvarDset.Fields("drfCodPessoa").Value)
            End If
            'Nro da Matricula (IRF)
            If IsDBNull(mvarDset.Fields("drfNroMatrExterno").Value) Then
                ' 0 stands for a NULL registration number, and a stored 0 cannot be told apart
                ' from it.
                mdrfNroMatrExterno = 0
            Else
                ' The same CInt rule applies. A number stored as text with leading zeros loses
                ' them, so "00123" becomes 123. Any value above 2147483647 overflows and ends the
                ' read with 2.
                mdrfNroMatrExterno = CInt(mvarDset.Fields("drfNroMatrExterno").Value)
            End If

            ' The 0 is set only after the last column has been read. A caller that sees 0
            ' therefore knows every member was assigned from the current row. After 1 or 2 the
            ' members must not be taken as belonging to the current row.
            mvarRetorno = 0
            ' Leaving here keeps a successful read from falling through into ERRO_LEITURA. Falling
            ' through would log an error and replace the 0 just set with 2. Any new column read
            ' must be placed above this line, not between it and the handler.
            Exit Sub
        End If

' Any runtime error between On Error and Exit Sub lands here. Examples are a column name missing
' from the recordset, a value that cannot be converted to the member's type, or an overflow in
' CInt. There is no Resume, so reading stops at the failing column. Members assigned earlier in
' this call already hold the current row's values, while every member after the failing column
' keeps what the previous call left.
ERRO_LEITURA:
        ' Err.Number and Err.Description are evaluated as arguments before the call runs. The
        ' handler therefore receives the details of the error that caused the jump here.
        Call CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        ' 2 tells a failed read apart from the 1 used for a missing recordset or end of data.
        ' Callers rely on exactly the three values 0, 1 and 2 described at the top of the method.
        mvarRetorno = 2

    End Sub

End Class
