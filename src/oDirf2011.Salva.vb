' Saves one row of the DIRF table from the object's current field values. It either inserts a new
' row or updates the existing row that matches four key columns: company code, branch number,
' retention code and identification. Salva depends on two flags of the object: mvarBuscaChave must
' be True, and mvarChaveExiste says whether the row is already present. The caller's pModo must
' agree with that flag: 1 asks for an insert, anything else asks for an update. The SQL text is
' built by concatenating the mdrf fields, with text quoted and numeric values passed through
' oLib.CR_DesformatVlr, and is run through the ADODB connection mvarCn. The result is reported
' only through mvarRetorno: 0 on success, 15 or 45 when pModo disagrees with the flag, and 2 when
' the flag check fails or any step raises an error.
Imports ADODB
Imports VBLibrary
Imports CR77Lib

Partial Friend Class oDirf2011
    Implements IDisposable

    ''' <summary>
    ''' pModo selects the requested operation: 1 means insert, and any other value means update of
    ''' an existing row. The method returns nothing, so callers must read mvarRetorno afterwards to
    ''' learn what happened. It does not query the table itself. The choice between INSERT and
    ''' UPDATE rests entirely on mvarChaveExiste as it stands when Salva is called.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        ' vSQL holds the statement text being assembled by repeated concatenation. The update
        ' branch overwrites it with a fresh prefix before building its second statement, so only
        ' the statement just built is ever executed.
        Dim vSQL As String = ""
        ' This guard runs before the error handler is installed, so this failure path shows its
        ' message directly rather than through oErr.CR_TrataErros. It exits with the same code 2
        ' used for runtime errors, so a caller reading only mvarRetorno cannot tell a skipped key
        ' lookup from a failed statement.
        If Not mvarBuscaChave Then
            VB6Methods.MsgBox6("oDirf:Método BuscaChave não executado!", MsgBoxStyle.Critical, "Método: Salva")
            mvarRetorno = 2
            Exit Sub
        End If

        ' From here on, every runtime error jumps to Trata_erro, including one raised by
        ' mvarCn.Execute. Statements already executed before the error are not undone by this
        ' method.
        On Error GoTo Trata_erro

        ' vModo is the operation actually chosen: 1 for INSERT, 0 for UPDATE. Every path that
        ' reaches the SQL branch below has assigned it, because the two mismatch cases leave
        ' first.
        Dim vModo As Short

        ' The choice crosses the lookup flag with the caller's request. Worked cases: row found
        ' and pModo = 1 gives code 15; row found and pModo = 2 gives an update; row not found and
        ' pModo = 1 gives an insert; row not found and pModo = 0 gives code 45. Only the two
        ' consistent combinations reach the SQL, so Salva never turns an insert request into an
        ' update or the other way round.
        If mvarChaveExiste = True Then
            If pModo = 1 Then
                ' Code 15 means an insert was asked for but the key already exists. No SQL has
                ' been built or run at this point, so the table is unchanged.
                mvarRetorno = 15
                Exit Sub
            Else
                ' Any pModo other than 1 counts as an update request here, not one particular
                ' value. For example, 0, 2 and -1 all lead to the UPDATE branch when the row
                ' exists.
                vModo = 0
            End If
        Else
            ' When the flag says the row is absent, only pModo = 1 is accepted.
            If pModo <> 1 Then
                ' Code 45 means an update was asked for but the key was reported absent. As with
                ' code 15, the method leaves before any SQL is executed.
                mvarRetorno = 45
                Exit Sub
            Else
                ' Insert is chosen only for a key reported absent, so the INSERT below is never
                ' attempted for a key flagged as existing.
                vModo = 1
            End If
        End If

        ' On the insert path, a single INSERT statement writes every column of the row, key
        ' columns included, in one mvarCn.Execute call.
        If vModo = 1 Then
            ' mvarBDEsquema is joined directly to DIRF with no separator added, so it must carry
            ' its own. For example, a value of dbo. produces INSERT INTO dbo.DIRF(. Both UPDATE
            ' statements below use the same prefix.
            vSQL = "INSERT INTO " & mvarBDEsquema & "DIRF("
            ' The column list and the VALUES list are matched purely by position: the n-th column
            ' named here receives the n-th value appended after VALUES. Both lists hold 221
            ' entries. Adding, removing or reordering a column in one list without the same change
            ' in the other shifts every later value into the wrong column, or makes the statement
            ' fail on a count mismatch.
            vSQL = vSQL & "drfCodEmpresa,"
            vSQL = vSQL & "drfNroFilial,"
            vSQL = vSQL & "drfCodRetencao,"
            vSQL = vSQL & "drfTipoPessoa,"
            ' drfIdentificacao is the fourth key column, together with drfCodEmpresa, drfNroFilial
            ' and drfCodRetencao. These four are exactly the columns both UPDATE statements test
            ' in their WHERE clauses, and the only ones they never set.
            vSQL = vSQL & "drfIdentificacao,"
            ' drfNomeBenef is a text column whose value goes through oLib.CR_fCheckTexto. The
            ' first UPDATE statement also rewrites it.
            vSQL = vSQL & "drfNomeBenef,"

            ' Fourteen blocks follow, suffixed 01 to 14, each naming the same seven columns in the
            ' same order: Rend, Ded, DedDp, DedPrevOfic, DedPensaoAl, DedPrevPriv, IR. The layout
            ' is suffix first: all seven columns for 01 come before any column for 02. The value
            ' list repeats exactly this arrangement, 98 entries in all.
            vSQL = vSQL & "drfRend01,"
            vSQL = vSQL & "drfDed01,"
            vSQL = vSQL & "drfDedDp01,"
            vSQL = vSQL & "drfDedPrevOfic01,"
            vSQL = vSQL & "drfDedPensaoAl01,"
            vSQL = vSQL & "drfDedPrevPriv01,"
            vSQL = vSQL & "drfIR01,"

            vSQL = vSQL & "drfRend02,"
            vSQL = vSQL & "drfDed02,"
            vSQL = vSQL & "drfDedDp02,"
            vSQL = vSQL & "drfDedPrevOfic02,"
            vSQL = vSQL & "drfDedPensaoAl02,"
            vSQL = vSQL & "drfDedPrevPriv02,"
            vSQL = vSQL & "drfIR02,"

            vSQL = vSQL & "drfRend03,"
            vSQL = vSQL & "drfDed03,"
            vSQL = vSQL & "drfDedDp03,"
            vSQL = vSQL & "drfDedPrevOfic03,"
            vSQL = vSQL & "drfDedPensaoAl03,"
            vSQL = vSQL & "drfDedPrevPriv03,"
            vSQL = vSQL & "drfIR03,"

            vSQL = vSQL & "drfRend04,"
            vSQL = vSQL & "drfDed04,"
            vSQL = vSQL & "drfDedDp04,"
            vSQL = vSQL & "drfDedPrevOfic04,"
            vSQL = vSQL & "drfDedPensaoAl04,"
            vSQL = vSQL & "drfDedPrevPriv04,"
            vSQL = vSQL & "drfIR04,"

            vSQL = vSQL & "drfRend05,"
            vSQL = vSQL & "drfDed05,"
            vSQL = vSQL & "drfDedDp05,"
            vSQL = vSQL & "drfDedPrevOfic05,"
            vSQL = vSQL & "drfDedPensaoAl05,"
            vSQL = vSQL & "drfDedPrevPriv05,"
            vSQL = vSQL & "drfIR05,"

            vSQL = vSQL & "drfRend06,"
            vSQL = vSQL & "drfDed06,"
            vSQL = vSQL & "drfDedDp06,"
            vSQL = vSQL & "drfDedPrevOfic06,"
            vSQL = vSQL & "drfDedPensaoAl06,"
            vSQL = vSQL & "drfDedPrevPriv06,"
            vSQL = vSQL & "drfIR06,"

            vSQL = vSQL & "drfRend07,"
            vSQL = vSQL & "drfDed07,"
            vSQL = vSQL & "drfDedDp07,"
            vSQL = vSQL & "drfDedPrevOfic07,"
            vSQL = vSQL & "drfDedPensaoAl07,"
            vSQL = vSQL & "drfDedPrevPriv07,"
            vSQL = vSQL & "drfIR07,"

            vSQL = vSQL & "drfRend08,"
            vSQL = vSQL & "drfDed08,"
            vSQL = vSQL & "drfDedDp08,"
            vSQL = vSQL & "drfDedPrevOfic08,"
            vSQL = vSQL & "drfDedPensaoAl08,"
            vSQL = vSQL & "drfDedPrevPriv08,"
            vSQL = vSQL & "drfIR08,"

            vSQL = vSQL & "drfRend09,"
            vSQL = vSQL & "drfDed09,"
            vSQL = vSQL & "drfDedDp09,"
            vSQL = vSQL & "drfDedPrevOfic09,"
            vSQL = vSQL & "drfDedPensaoAl09,"
            vSQL = vSQL & "drfDedPrevPriv09,"
            vSQL = vSQL & "drfIR09,"

            vSQL = vSQL & "drfRend10,"
            vSQL = vSQL & "drfDed10,"
            vSQL = vSQL & "drfDedDp10,"
            vSQL = vSQL & "drfDedPrevOfic10,"
            vSQL = vSQL & "drfDedPensaoAl10,"
            vSQL = vSQL & "drfDedPrevPriv10,"
            vSQL = vSQL & "drfIR10,"

            vSQL = vSQL & "drfRend11,"
            vSQL = vSQL & "drfDed11,"
            vSQL = vSQL & "drfDedDp11,"
            vSQL = vSQL & "drfDedPrevOfic11,"
            vSQL = vSQL & "drfDedPensaoAl11,"
            vSQL = vSQL & "drfDedPrevPriv11,"
            vSQL = vSQL & "drfIR11,"

            vSQL = vSQL & "drfRend12,"
            vSQL = vSQL & "drfDed12,"
            vSQL = vSQL & "drfDedDp12,"
            vSQL = vSQL & "drfDedPrevOfic12,"
            vSQL = vSQL & "drfDedPensaoAl12,"
            vSQL = vSQL & "drfDedPrevPriv12,"
            vSQL = vSQL & "drfIR12,"

            vSQL = vSQL & "drfRend13,"
            vSQL = vSQL & "drfDed13,"
            vSQL = vSQL & "drfDedDp13,"
            vSQL = vSQL & "drfDedPrevOfic13,"
            vSQL = vSQL & "drfDedPensaoAl13,"
            vSQL = vSQL & "drfDedPrevPriv13,"
            vSQL = vSQL & "drfIR13,"

            ' Block 14 closes the seven-column layout. The column after drfIR14 begins the
            ' series-first layout below, and the value list must change layout at the same point.
            vSQL = vSQL & "drfRend14,"
            vSQL = vSQL & "drfDed14,"
            vSQL = vSQL & "drfDedDp14,"
            vSQL = vSQL & "drfDedPrevOfic14,"
            vSQL = vSQL & "drfDedPensaoAl14,"
            vSQL = vSQL & "drfDedPrevPriv14,"
            vSQL = vSQL & "drfIR14,"

            ' From here the layout switches to series first: all fourteen columns of one kind, 01
            ' to 14, come before the next kind begins. Five such series follow in a row,
            ' DiariasAjudaCusto, IndenRescContrTrab, AbonoPecuniario, PensaoAposRefor and
            ' ParcIsentaAposent, 70 columns in all. The VALUES side lists them in this same
            ' series-first order.
            vSQL = vSQL & "drfDiariasAjudaCusto01,"
            vSQL = vSQL & "drfDiariasAjudaCusto02,"
            vSQL = vSQL & "drfDiariasAjudaCusto03,"
            vSQL = vSQL & "drfDiariasAjudaCusto04,"
            vSQL = vSQL & "drfDiariasAjudaCusto05,"
            vSQL = vSQL & "drfDiariasAjudaCusto06,"
            vSQL = vSQL & "drfDiariasAjudaCusto07,"
            vSQL = vSQL & "drfDiariasAjudaCusto08,"
            vSQL = vSQL & "drfDiariasAjudaCusto09,"
            vSQL = vSQL & "drfDiariasAjudaCusto10,"
            vSQL = vSQL & "drfDiariasAjudaCusto11,"
            vSQL = vSQL & "drfDiariasAjudaCusto12,"
            vSQL = vSQL & "drfDiariasAjudaCusto13,"
            vSQL = vSQL & "drfDiariasAjudaCusto14,"

            vSQL = vSQL & "drfIndenRescContrTrab01,"
            vSQL = vSQL & "drfIndenRescContrTrab02,"
            vSQL = vSQL & "drfIndenRescContrTrab03,"
            vSQL = vSQL & "drfIndenRescContrTrab04,"
            vSQL = vSQL & "drfIndenRescContrTrab05,"
            vSQL = vSQL & "drfIndenRescContrTrab06,"
            vSQL = vSQL & "drfIndenRescContrTrab07,"
            vSQL = vSQL & "drfIndenRescContrTrab08,"
            vSQL = vSQL & "drfIndenRescContrTrab09,"
            vSQL = vSQL & "drfIndenRescContrTrab10,"
            vSQL = vSQL & "drfIndenRescContrTrab11,"
            vSQL = vSQL & "drfIndenRescContrTrab12,"
            vSQL = vSQL & "drfIndenRescContrTrab13,"
            vSQL = vSQL & "drfIndenRescContrTrab14,"

            vSQL = vSQL & "drfAbonoPecuniario01,"
            vSQL = vSQL & "drfAbonoPecuniario02,"
            vSQL = vSQL & "drfAbonoPecuniario03,"
            vSQL = vSQL & "drfAbonoPecuniario04,"
            vSQL = vSQL & "drfAbonoPecuniario05,"
            vSQL = vSQL & "drfAbonoPecuniario06,"
            vSQL = vSQL & "drfAbonoPecuniario07,"
            vSQL = vSQL & "drfAbonoPecuniario08,"
            vSQL = vSQL & "drfAbonoPecuniario09,"
            vSQL = vSQL & "drfAbonoPecuniario10,"
            vSQL = vSQL & "drfAbonoPecuniario11,"
            vSQL = vSQL & "drfAbonoPecuniario12,"
            vSQL = vSQL & "drfAbonoPecuniario13,"
            vSQL = vSQL & "drfAbonoPecuniario14,"

            vSQL = vSQL & "drfPensaoAposRefor01,"
            vSQL = vSQL & "drfPensaoAposRefor02,"
            vSQL = vSQL & "drfPensaoAposRefor03,"
            vSQL = vSQL & "drfPensaoAposRefor04,"
            vSQL = vSQL & "drfPensaoAposRefor05,"
            vSQL = vSQL & "drfPensaoAposRefor06,"
            vSQL = vSQL & "drfPensaoAposRefor07,"
            vSQL = vSQL & "drfPensaoAposRefor08,"
            vSQL = vSQL & "drfPensaoAposRefor09,"
            vSQL = vSQL & "drfPensaoAposRefor10,"
            vSQL = vSQL & "drfPensaoAposRefor11,"
            vSQL = vSQL & "drfPensaoAposRefor12,"
            vSQL = vSQL & "drfPensaoAposRefor13,"
            vSQL = vSQL & "drfPensaoAposRefor14,"

            vSQL = vSQL & "drfParcIsentaAposent01,"
            vSQL = vSQL & "drfParcIsentaAposent02,"
            vSQL = vSQL & "drfParcIsentaAposent03,"
            vSQL = vSQL & "drfParcIsentaAposent04,"
            vSQL = vSQL & "drfParcIsentaAposent05,"
            vSQL = vSQL & "drfParcIsentaAposent06,"
            vSQL = vSQL & "drfParcIsentaAposent07,"
            vSQL = vSQL & "drfParcIsentaAposent08,"
            vSQL = vSQL & "drfParcIsentaAposent09,"
            vSQL = vSQL & "drfParcIsentaAposent10,"
            vSQL = vSQL & "drfParcIsentaAposent11,"
            vSQL = vSQL & "drfParcIsentaAposent12,"
            vSQL = vSQL & "drfParcIsentaAposent13,"
            vSQL = vSQL & "drfParcIsentaAposent14,"

            ' Three single, unsuffixed columns sit between the fifth series and the
            ' OutrRendIsentos series. drfOutrRendIsentosDenom is the only text column among them,
            ' so its value is quoted while its neighbours are not.
            vSQL = vSQL & "drfLucrosDividPagos1996,"
            vSQL = vSQL & "drfVlrPagTitualSocioEPP,"
            vSQL = vSQL & "drfOutrRendIsentosDenom,"
            ' drfOutrRendIsentos01 to 14 follow their text column directly. Two more
            ' fourteen-column series then complete the numeric part of the list.
            vSQL = vSQL & "drfOutrRendIsentos01,"
            vSQL = vSQL & "drfOutrRendIsentos02,"
            vSQL = vSQL & "drfOutrRendIsentos03,"
            vSQL = vSQL & "drfOutrRendIsentos04,"
            vSQL = vSQL & "drfOutrRendIsentos05,"
            vSQL = vSQL & "drfOutrRendIsentos06,"
            vSQL = vSQL & "drfOutrRendIsentos07,"
            vSQL = vSQL & "drfOutrRendIsentos08,"
            vSQL = vSQL & "drfOutrRendIsentos09,"
            vSQL = vSQL & "drfOutrRendIsentos10,"
            vSQL = vSQL & "drfOutrRendIsentos11,"
            vSQL = vSQL & "drfOutrRendIsentos12,"
            vSQL = vSQL & "drfOutrRendIsentos13,"
            vSQL = vSQL & "drfOutrRendIsentos14,"

            ' MedicoResidente and the series after it run back to back, 28 columns in total. Both
            ' are written by the second UPDATE statement, not the first.
            vSQL = vSQL & "drfMedicoResidente01,"
            vSQL = vSQL & "drfMedicoResidente02,"
            vSQL = vSQL & "drfMedicoResidente03,"
            vSQL = vSQL & "drfMedicoResidente04,"
            vSQL = vSQL & "drfMedicoResidente05,"
            vSQL = vSQL & "drfMedicoResidente06,"
            vSQL = vSQL & "drfMedicoResidente07,"
            vSQL = vSQL & "drfMedicoResidente08,"
            vSQL = vSQL & "drfMedicoResidente09,"
            vSQL = vSQL & "drfMedicoResidente10,"
            vSQL = vSQL & "drfMedicoResidente11,"
            vSQL = vSQL & "drfMedicoResidente12,"
            vSQL = vSQL & "drfMedicoResidente13,"
            vSQL = vSQL & "drfMedicoResidente14,"
            vSQL = vSQL & "drfVoluntarioFifa01,"
            vSQL = vSQL & "drfVoluntarioFifa02,"
            vSQL = vSQL & "drfVoluntarioFifa03,"
            vSQL = vSQL & "drfVoluntarioFifa04,"
            vSQL = vSQL & "drfVoluntarioFifa05,"
            vSQL = vSQL & "drfVoluntarioFifa06,"
            vSQL = vSQL & "drfVoluntarioFifa07,"
            vSQL = vSQL & "drfVoluntarioFifa08,"
            vSQL = vSQL & "drfVoluntarioFifa09,"
            vSQL = vSQL & "drfVoluntarioFifa10,"
            vSQL = vSQL & "drfVoluntarioFifa11,"
            vSQL = vSQL & "drfVoluntarioFifa12,"
            vSQL = vSQL & "drfVoluntarioFifa13,"
            vSQL = vSQL & "drfVoluntarioFifa14,"
            ' The last two columns are not numbered series. Their values are appended as they
            ' stand, without quoting and without CR_DesformatVlr.
            vSQL = vSQL & "drfCodPessoa,"
            ' drfNroMatrExterno is the only column without a trailing comma, and its string also
            ' closes the column list. A column added after it must move the closing parenthesis
            ' and add a comma to this entry.
            vSQL = vSQL & "drfNroMatrExterno)"
            ' The value list starts here and must follow the column list entry for entry.
            vSQL = vSQL & " VALUES ("
            ' drfCodEmpresa and drfCodRetencao are text values escaped by doubling each single
            ' quote before being wrapped in quotes. For example, A'B becomes 'A''B', which the
            ' database reads back as A'B. Both WHERE clauses below encode these two keys the same
            ' way.
            vSQL = vSQL & "'" & Replace(mdrfCodEmpresa, "'", "''") & "',"
            ' drfNroFilial is appended without quotes, so its string form goes into the statement
            ' as a bare literal. A branch number of 3 produces 3, at this position, and the WHERE
            ' clauses compare it the same unquoted way.
            vSQL = vSQL & mdrfNroFilial & ","
            vSQL = vSQL & "'" & Replace(mdrfCodRetencao, "'", "''") & "',"
            ' drfTipoPessoa is likewise unquoted here and in the first UPDATE statement.
            vSQL = vSQL & mdrfTipoPessoa & ","
            ' The identification and the beneficiary name go through oLib.CR_fCheckTexto, rather
            ' than Replace, before being quoted. Each key value is encoded here the same way as in
            ' both WHERE clauses, so the text written on insert is produced the same way as the
            ' text compared on update. Changing the encoding in one place and not the others would
            ' stop the updates from finding the row.
            vSQL = vSQL & "'" & oLib.CR_fCheckTexto(mdrfIdentificacao) & "',"
            vSQL = vSQL & "'" & oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"

            ' Every numeric value passes through oLib.CR_DesformatVlr and is appended without
            ' quotes. Whatever that routine returns is therefore read by the database as a bare
            ' literal at this position. The fourteen seven-value blocks below mirror the column
            ' blocks one for one.
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR01) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR02) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR03) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR04) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR05) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR06) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR07) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR08) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR09) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR10) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR11) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR12) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR13) & ","

            ' This is block 14 of the values. The value after mdrfIR14 must line up with
            ' drfDiariasAjudaCusto01, the first column of the series-first layout.
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfRend14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDed14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedDp14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevOfic14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPensaoAl14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDedPrevPriv14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIR14) & ","

            ' Values switch to series-first order here, matching the column list: all fourteen
            ' DiariasAjudaCusto values come before the first IndenRescContrTrab value.
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto14) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab14) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfAbonoPecuniario14) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfPensaoAposRefor14) & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfParcIsentaAposent14) & ","

            ' The three single values come between the fifth series and the OutrRendIsentos
            ' series, in the same order as their columns.
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfLucrosDividPagos1996) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVlrPagTitualSocioEPP) & ","
            ' This text column's value is the only one in this stretch that passes through
            ' oLib.CR_fCheckTexto and is wrapped in quotes.
            vSQL = vSQL & "'" & oLib.CR_fCheckTexto(mdrfOutrRendIsentosDenom) & "'" & ","

            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfOutrRendIsentos14) & ","

            ' The last two series of values, 28 in all, correspond to the MedicoResidente columns
            ' and the series that follows them.
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfMedicoResidente14) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa01) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa02) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa03) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa04) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa05) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa06) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa07) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa08) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa09) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa10) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa11) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa12) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa13) & ","
            vSQL = vSQL & oLib.CR_DesformatVlr(mdrfVoluntarioFifa14) & ","
            ' mdrfCodPessoa and mdrfNroMatrExterno are appended unquoted, like the branch number,
            ' and the closing parenthesis ends the statement.
            vSQL = vSQL & mdrfCodPessoa & ","
            vSQL = vSQL & mdrfNroMatrExterno & ")"
            ' The whole row is written by one call on the ADODB connection. An error raised by the
            ' database here jumps to Trata_erro, so mvarRetorno ends as 2 rather than 0.
            mvarCn.Execute(vSQL)
        Else
            ' On the update path, two UPDATE statements are built and executed one after the
            ' other, both restricted by the same four-column WHERE clause. Their SET lists leave
            ' out drfCodEmpresa, drfNroFilial, drfCodRetencao and drfIdentificacao, so an update
            ' never changes the row's key. Salva cannot move a row to a different key.
            vSQL = "UPDATE " & mvarBDEsquema & "DIRF SET "
            ' The first statement sets drfTipoPessoa, drfNomeBenef, the fourteen seven-column
            ' blocks, drfCodPessoa and drfNroMatrExterno, 102 columns in all. Every other non-key
            ' column is left to the second statement.
            vSQL = vSQL & "drfTipoPessoa = " & mdrfTipoPessoa & ","
            vSQL = vSQL & "drfNomeBenef ='" & oLib.CR_fCheckTexto(mdrfNomeBenef) & "',"
            ' Each assignment names its own column, so unlike the INSERT these lines are not
            ' matched by position; only the commas between them must be kept right.
            vSQL = vSQL & "drfRend01 = " & oLib.CR_DesformatVlr(mdrfRend01) & ","
            vSQL = vSQL & "drfDed01 = " & oLib.CR_DesformatVlr(mdrfDed01) & ","
            vSQL = vSQL & "drfDedDp01 = " & oLib.CR_DesformatVlr(mdrfDedDp01) & ","
            vSQL = vSQL & "drfDedPrevOfic01 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic01) & ","
            vSQL = vSQL & "drfDedPensaoAl01 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl01) & ","
            vSQL = vSQL & "drfDedPrevPriv01 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv01) & ","
            vSQL = vSQL & "drfIR01 = " & oLib.CR_DesformatVlr(mdrfIR01) & ","

            vSQL = vSQL & "drfRend02 = " & oLib.CR_DesformatVlr(mdrfRend02) & ","
            vSQL = vSQL & "drfDed02 = " & oLib.CR_DesformatVlr(mdrfDed02) & ","
            vSQL = vSQL & "drfDedDp02 = " & oLib.CR_DesformatVlr(mdrfDedDp02) & ","
            vSQL = vSQL & "drfDedPrevOfic02 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic02) & ","
            vSQL = vSQL & "drfDedPensaoAl02 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl02) & ","
            vSQL = vSQL & "drfDedPrevPriv02 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv02) & ","
            vSQL = vSQL & "drfIR02 = " & oLib.CR_DesformatVlr(mdrfIR02) & ","

            vSQL = vSQL & "drfRend03 = " & oLib.CR_DesformatVlr(mdrfRend03) & ","
            vSQL = vSQL & "drfDed03 = " & oLib.CR_DesformatVlr(mdrfDed03) & ","
            vSQL = vSQL & "drfDedDp03 = " & oLib.CR_DesformatVlr(mdrfDedDp03) & ","
            vSQL = vSQL & "drfDedPrevOfic03 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic03) & ","
            vSQL = vSQL & "drfDedPensaoAl03 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl03) & ","
            vSQL = vSQL & "drfDedPrevPriv03 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv03) & ","
            vSQL = vSQL & "drfIR03 = " & oLib.CR_DesformatVlr(mdrfIR03) & ","

            vSQL = vSQL & "drfRend04 = " & oLib.CR_DesformatVlr(mdrfRend04) & ","
            vSQL = vSQL & "drfDed04 = " & oLib.CR_DesformatVlr(mdrfDed04) & ","
            vSQL = vSQL & "drfDedDp04 = " & oLib.CR_DesformatVlr(mdrfDedDp04) & ","
            vSQL = vSQL & "drfDedPrevOfic04 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic04) & ","
            vSQL = vSQL & "drfDedPensaoAl04 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl04) & ","
            vSQL = vSQL & "drfDedPrevPriv04 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv04) & ","
            vSQL = vSQL & "drfIR04 = " & oLib.CR_DesformatVlr(mdrfIR04) & ","

            vSQL = vSQL & "drfRend05 = " & oLib.CR_DesformatVlr(mdrfRend05) & ","
            vSQL = vSQL & "drfDed05 = " & oLib.CR_DesformatVlr(mdrfDed05) & ","
            vSQL = vSQL & "drfDedDp05 = " & oLib.CR_DesformatVlr(mdrfDedDp05) & ","
            vSQL = vSQL & "drfDedPrevOfic05 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic05) & ","
            vSQL = vSQL & "drfDedPensaoAl05 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl05) & ","
            vSQL = vSQL & "drfDedPrevPriv05 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv05) & ","
            vSQL = vSQL & "drfIR05 = " & oLib.CR_DesformatVlr(mdrfIR05) & ","

            vSQL = vSQL & "drfRend06 = " & oLib.CR_DesformatVlr(mdrfRend06) & ","
            vSQL = vSQL & "drfDed06 = " & oLib.CR_DesformatVlr(mdrfDed06) & ","
            vSQL = vSQL & "drfDedDp06 = " & oLib.CR_DesformatVlr(mdrfDedDp06) & ","
            vSQL = vSQL & "drfDedPrevOfic06 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic06) & ","
            vSQL = vSQL & "drfDedPensaoAl06 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl06) & ","
            vSQL = vSQL & "drfDedPrevPriv06 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv06) & ","
            vSQL = vSQL & "drfIR06 = " & oLib.CR_DesformatVlr(mdrfIR06) & ","

            vSQL = vSQL & "drfRend07 = " & oLib.CR_DesformatVlr(mdrfRend07) & ","
            vSQL = vSQL & "drfDed07 = " & oLib.CR_DesformatVlr(mdrfDed07) & ","
            vSQL = vSQL & "drfDedDp07 = " & oLib.CR_DesformatVlr(mdrfDedDp07) & ","
            vSQL = vSQL & "drfDedPrevOfic07 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic07) & ","
            vSQL = vSQL & "drfDedPensaoAl07 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl07) & ","
            vSQL = vSQL & "drfDedPrevPriv07 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv07) & ","
            vSQL = vSQL & "drfIR07 = " & oLib.CR_DesformatVlr(mdrfIR07) & ","

            vSQL = vSQL & "drfRend08 = " & oLib.CR_DesformatVlr(mdrfRend08) & ","
            vSQL = vSQL & "drfDed08 = " & oLib.CR_DesformatVlr(mdrfDed08) & ","
            vSQL = vSQL & "drfDedDp08 = " & oLib.CR_DesformatVlr(mdrfDedDp08) & ","
            vSQL = vSQL & "drfDedPrevOfic08 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic08) & ","
            vSQL = vSQL & "drfDedPensaoAl08 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl08) & ","
            vSQL = vSQL & "drfDedPrevPriv08 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv08) & ","
            vSQL = vSQL & "drfIR08 = " & oLib.CR_DesformatVlr(mdrfIR08) & ","

            vSQL = vSQL & "drfRend09 = " & oLib.CR_DesformatVlr(mdrfRend09) & ","
            vSQL = vSQL & "drfDed09 = " & oLib.CR_DesformatVlr(mdrfDed09) & ","
            vSQL = vSQL & "drfDedDp09 = " & oLib.CR_DesformatVlr(mdrfDedDp09) & ","
            vSQL = vSQL & "drfDedPrevOfic09 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic09) & ","
            vSQL = vSQL & "drfDedPensaoAl09 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl09) & ","
            vSQL = vSQL & "drfDedPrevPriv09 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv09) & ","
            vSQL = vSQL & "drfIR09 = " & oLib.CR_DesformatVlr(mdrfIR09) & ","

            vSQL = vSQL & "drfRend10 = " & oLib.CR_DesformatVlr(mdrfRend10) & ","
            vSQL = vSQL & "drfDed10 = " & oLib.CR_DesformatVlr(mdrfDed10) & ","
            vSQL = vSQL & "drfDedDp10 = " & oLib.CR_DesformatVlr(mdrfDedDp10) & ","
            vSQL = vSQL & "drfDedPrevOfic10 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic10) & ","
            vSQL = vSQL & "drfDedPensaoAl10 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl10) & ","
            vSQL = vSQL & "drfDedPrevPriv10 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv10) & ","
            vSQL = vSQL & "drfIR10 = " & oLib.CR_DesformatVlr(mdrfIR10) & ","

            vSQL = vSQL & "drfRend11 = " & oLib.CR_DesformatVlr(mdrfRend11) & ","
            vSQL = vSQL & "drfDed11 = " & oLib.CR_DesformatVlr(mdrfDed11) & ","
            vSQL = vSQL & "drfDedDp11 = " & oLib.CR_DesformatVlr(mdrfDedDp11) & ","
            vSQL = vSQL & "drfDedPrevOfic11 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic11) & ","
            vSQL = vSQL & "drfDedPensaoAl11 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl11) & ","
            vSQL = vSQL & "drfDedPrevPriv11 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv11) & ","
            vSQL = vSQL & "drfIR11 = " & oLib.CR_DesformatVlr(mdrfIR11) & ","

            vSQL = vSQL & "drfRend12 = " & oLib.CR_DesformatVlr(mdrfRend12) & ","
            vSQL = vSQL & "drfDed12 = " & oLib.CR_DesformatVlr(mdrfDed12) & ","
            vSQL = vSQL & "drfDedDp12 = " & oLib.CR_DesformatVlr(mdrfDedDp12) & ","
            vSQL = vSQL & "drfDedPrevOfic12 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic12) & ","
            vSQL = vSQL & "drfDedPensaoAl12 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl12) & ","
            vSQL = vSQL & "drfDedPrevPriv12 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv12) & ","
            vSQL = vSQL & "drfIR12 = " & oLib.CR_DesformatVlr(mdrfIR12) & ","

            vSQL = vSQL & "drfRend13 = " & oLib.CR_DesformatVlr(mdrfRend13) & ","
            vSQL = vSQL & "drfDed13 = " & oLib.CR_DesformatVlr(mdrfDed13) & ","
            vSQL = vSQL & "drfDedDp13 = " & oLib.CR_DesformatVlr(mdrfDedDp13) & ","
            vSQL = vSQL & "drfDedPrevOfic13 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic13) & ","
            vSQL = vSQL & "drfDedPensaoAl13 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl13) & ","
            vSQL = vSQL & "drfDedPrevPriv13 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv13) & ","
            vSQL = vSQL & "drfIR13 = " & oLib.CR_DesformatVlr(mdrfIR13) & ","

            vSQL = vSQL & "drfRend14 = " & oLib.CR_DesformatVlr(mdrfRend14) & ","
            vSQL = vSQL & "drfDed14 = " & oLib.CR_DesformatVlr(mdrfDed14) & ","
            vSQL = vSQL & "drfDedDp14 = " & oLib.CR_DesformatVlr(mdrfDedDp14) & ","
            ' In block 14, drfIR14 is assigned ahead of the other three columns. Because each
            ' assignment names its column, the result is the same whatever the order within SET.
            vSQL = vSQL & "drfIR14 = " & oLib.CR_DesformatVlr(mdrfIR14) & ","

            vSQL = vSQL & "drfDedPrevOfic14 = " & oLib.CR_DesformatVlr(mdrfDedPrevOfic14) & ","
            vSQL = vSQL & "drfDedPensaoAl14 = " & oLib.CR_DesformatVlr(mdrfDedPensaoAl14) & ","
            vSQL = vSQL & "drfDedPrevPriv14 = " & oLib.CR_DesformatVlr(mdrfDedPrevPriv14) & ","

            ' drfCodPessoa and drfNroMatrExterno are written by the first statement.
            ' drfNroMatrExterno carries no trailing comma because it is the last assignment before
            ' WHERE; an assignment added after it must add one.
            vSQL = vSQL & "drfCodPessoa = " & mdrfCodPessoa & ","
            vSQL = vSQL & "drfNroMatrExterno = " & mdrfNroMatrExterno
            ' Both the keyword and the first condition carry a leading space. The resulting double
            ' space is ignored by SQL.
            vSQL = vSQL & " WHERE "
            ' The row is matched on all four key columns, each encoded exactly as in the INSERT.
            ' If no row matches, for instance because it was removed after the lookup, this code
            ' sees no error and mvarRetorno still ends as 0.
            vSQL = vSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND drfNroFilial = " & mdrfNroFilial
            vSQL = vSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSQL = vSQL & " AND drfIdentificacao ='" & oLib.CR_fCheckTexto(mdrfIdentificacao) & "'"
            ' The first statement is sent before the second is even built, and nothing here groups
            ' the two. If the second one fails, the changes made by this one remain and
            ' mvarRetorno becomes 2.
            mvarCn.Execute(vSQL)

            ' vSQL is reassigned, not appended to, so the second statement starts fresh. It writes
            ' the five series-first series, the three single columns and the last two series, 115
            ' columns. Together with the first statement's 102, that covers all 217 non-key
            ' columns the INSERT writes.
            vSQL = "UPDATE " & mvarBDEsquema & "DIRF SET "
            ' The DiariasAjudaCusto series opens the second statement. Adding a column to the
            ' table means adding it to the INSERT lists and to one of the two SET lists, or
            ' updates will leave it untouched.
            vSQL = vSQL & "drfDiariasAjudaCusto01 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto01) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto02 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto02) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto03 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto03) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto04 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto04) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto05 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto05) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto06 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto06) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto07 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto07) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto08 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto08) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto09 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto09) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto10 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto10) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto11 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto11) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto12 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto12) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto13 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto13) & ","
            vSQL = vSQL & "drfDiariasAjudaCusto14 = " & oLib.CR_DesformatVlr(mdrfDiariasAjudaCusto14) & ","

            vSQL = vSQL & "drfIndenRescContrTrab01 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab01) & ","
            vSQL = vSQL & "drfIndenRescContrTrab02 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab02) & ","
            vSQL = vSQL & "drfIndenRescContrTrab03 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab03) & ","
            vSQL = vSQL & "drfIndenRescContrTrab04 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab04) & ","
            vSQL = vSQL & "drfIndenRescContrTrab05 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab05) & ","
            vSQL = vSQL & "drfIndenRescContrTrab06 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab06) & ","
            vSQL = vSQL & "drfIndenRescContrTrab07 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab07) & ","
            vSQL = vSQL & "drfIndenRescContrTrab08 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab08) & ","
            vSQL = vSQL & "drfIndenRescContrTrab09 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab09) & ","
            vSQL = vSQL & "drfIndenRescContrTrab10 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab10) & ","
            vSQL = vSQL & "drfIndenRescContrTrab11 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab11) & ","
            vSQL = vSQL & "drfIndenRescContrTrab12 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab12) & ","
            vSQL = vSQL & "drfIndenRescContrTrab13 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab13) & ","
            vSQL = vSQL & "drfIndenRescContrTrab14 = " & oLib.CR_DesformatVlr(mdrfIndenRescContrTrab14) & ","

            vSQL = vSQL & "drfAbonoPecuniario01 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario01) & ","
            vSQL = vSQL & "drfAbonoPecuniario02 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario02) & ","
            vSQL = vSQL & "drfAbonoPecuniario03 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario03) & ","
            vSQL = vSQL & "drfAbonoPecuniario04 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario04) & ","
            vSQL = vSQL & "drfAbonoPecuniario05 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario05) & ","
            vSQL = vSQL & "drfAbonoPecuniario06 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario06) & ","
            vSQL = vSQL & "drfAbonoPecuniario07 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario07) & ","
            vSQL = vSQL & "drfAbonoPecuniario08 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario08) & ","
            vSQL = vSQL & "drfAbonoPecuniario09 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario09) & ","
            vSQL = vSQL & "drfAbonoPecuniario10 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario10) & ","
            vSQL = vSQL & "drfAbonoPecuniario11 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario11) & ","
            vSQL = vSQL & "drfAbonoPecuniario12 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario12) & ","
            vSQL = vSQL & "drfAbonoPecuniario13 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario13) & ","
            vSQL = vSQL & "drfAbonoPecuniario14 = " & oLib.CR_DesformatVlr(mdrfAbonoPecuniario14) & ","

            vSQL = vSQL & "drfPensaoAposRefor01 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor01) & ","
            vSQL = vSQL & "drfPensaoAposRefor02 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor02) & ","
            vSQL = vSQL & "drfPensaoAposRefor03 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor03) & ","
            vSQL = vSQL & "drfPensaoAposRefor04 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor04) & ","
            vSQL = vSQL & "drfPensaoAposRefor05 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor05) & ","
            vSQL = vSQL & "drfPensaoAposRefor06 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor06) & ","
            vSQL = vSQL & "drfPensaoAposRefor07 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor07) & ","
            vSQL = vSQL & "drfPensaoAposRefor08 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor08) & ","
            vSQL = vSQL & "drfPensaoAposRefor09 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor09) & ","
            vSQL = vSQL & "drfPensaoAposRefor10 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor10) & ","
            vSQL = vSQL & "drfPensaoAposRefor11 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor11) & ","
            vSQL = vSQL & "drfPensaoAposRefor12 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor12) & ","
            vSQL = vSQL & "drfPensaoAposRefor13 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor13) & ","
            vSQL = vSQL & "drfPensaoAposRefor14 = " & oLib.CR_DesformatVlr(mdrfPensaoAposRefor14) & ","

            vSQL = vSQL & "drfParcIsentaAposent01 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent01) & ","
            vSQL = vSQL & "drfParcIsentaAposent02 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent02) & ","
            vSQL = vSQL & "drfParcIsentaAposent03 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent03) & ","
            vSQL = vSQL & "drfParcIsentaAposent04 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent04) & ","
            vSQL = vSQL & "drfParcIsentaAposent05 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent05) & ","
            vSQL = vSQL & "drfParcIsentaAposent06 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent06) & ","
            vSQL = vSQL & "drfParcIsentaAposent07 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent07) & ","
            vSQL = vSQL & "drfParcIsentaAposent08 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent08) & ","
            vSQL = vSQL & "drfParcIsentaAposent09 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent09) & ","
            vSQL = vSQL & "drfParcIsentaAposent10 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent10) & ","
            vSQL = vSQL & "drfParcIsentaAposent11 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent11) & ","
            vSQL = vSQL & "drfParcIsentaAposent12 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent12) & ","
            vSQL = vSQL & "drfParcIsentaAposent13 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent13) & ","
            vSQL = vSQL & "drfParcIsentaAposent14 = " & oLib.CR_DesformatVlr(mdrfParcIsentaAposent14) & ","

            ' These are the three single columns: drfOutrRendIsentosDenom is quoted as text, while
            ' the other two pass through oLib.CR_DesformatVlr and stay unquoted.
            vSQL = vSQL & "drfLucrosDividPagos1996 = " & oLib.CR_DesformatVlr(mdrfLucrosDividPagos1996) & ","
            vSQL = vSQL & "drfVlrPagTitualSocioEPP = " & oLib.CR_DesformatVlr(mdrfVlrPagTitualSocioEPP) & ","
            vSQL = vSQL & "drfOutrRendIsentosDenom ='" & oLib.CR_fCheckTexto(mdrfOutrRendIsentosDenom) & "',"

            vSQL = vSQL & "drfOutrRendIsentos01 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos01) & ","
            vSQL = vSQL & "drfOutrRendIsentos02 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos02) & ","
            vSQL = vSQL & "drfOutrRendIsentos03 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos03) & ","
            vSQL = vSQL & "drfOutrRendIsentos04 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos04) & ","
            vSQL = vSQL & "drfOutrRendIsentos05 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos05) & ","
            vSQL = vSQL & "drfOutrRendIsentos06 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos06) & ","
            vSQL = vSQL & "drfOutrRendIsentos07 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos07) & ","
            vSQL = vSQL & "drfOutrRendIsentos08 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos08) & ","
            vSQL = vSQL & "drfOutrRendIsentos09 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos09) & ","
            vSQL = vSQL & "drfOutrRendIsentos10 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos10) & ","
            vSQL = vSQL & "drfOutrRendIsentos11 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos11) & ","
            vSQL = vSQL & "drfOutrRendIsentos12 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos12) & ","
            vSQL = vSQL & "drfOutrRendIsentos13 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos13) & ","
            vSQL = vSQL & "drfOutrRendIsentos14 = " & oLib.CR_DesformatVlr(mdrfOutrRendIsentos14) & ","

            vSQL = vSQL & "drfMedicoResidente01 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente01) & ","
            vSQL = vSQL & "drfMedicoResidente02 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente02) & ","
            vSQL = vSQL & "drfMedicoResidente03 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente03) & ","
            vSQL = vSQL & "drfMedicoResidente04 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente04) & ","
            vSQL = vSQL & "drfMedicoResidente05 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente05) & ","
            vSQL = vSQL & "drfMedicoResidente06 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente06) & ","
            vSQL = vSQL & "drfMedicoResidente07 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente07) & ","
            vSQL = vSQL & "drfMedicoResidente08 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente08) & ","
            vSQL = vSQL & "drfMedicoResidente09 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente09) & ","
            vSQL = vSQL & "drfMedicoResidente10 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente10) & ","
            vSQL = vSQL & "drfMedicoResidente11 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente11) & ","
            vSQL = vSQL & "drfMedicoResidente12 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente12) & ","
            vSQL = vSQL & "drfMedicoResidente13 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente13) & ","
            vSQL = vSQL & "drfMedicoResidente14 = " & oLib.CR_DesformatVlr(mdrfMedicoResidente14) & ","
            vSQL = vSQL & "drfVoluntarioFifa01 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa01) & ","
            vSQL = vSQL & "drfVoluntarioFifa02 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa02) & ","
            vSQL = vSQL & "drfVoluntarioFifa03 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa03) & ","
            vSQL = vSQL & "drfVoluntarioFifa04 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa04) & ","
            vSQL = vSQL & "drfVoluntarioFifa05 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa05) & ","
            vSQL = vSQL & "drfVoluntarioFifa06 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa06) & ","
            vSQL = vSQL & "drfVoluntarioFifa07 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa07) & ","
            vSQL = vSQL & "drfVoluntarioFifa08 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa08) & ","
            vSQL = vSQL & "drfVoluntarioFifa09 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa09) & ","
            vSQL = vSQL & "drfVoluntarioFifa10 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa10) & ","
            vSQL = vSQL & "drfVoluntarioFifa11 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa11) & ","
            vSQL = vSQL & "drfVoluntarioFifa12 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa12) & ","
            vSQL = vSQL & "drfVoluntarioFifa13 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa13) & ","
            ' The last assignment has no trailing comma. An assignment added after it must add one
            ' here.
            vSQL = vSQL & "drfVoluntarioFifa14 = " & oLib.CR_DesformatVlr(mdrfVoluntarioFifa14)
            ' This WHERE clause must stay identical in meaning to the first statement's, so that
            ' both statements update the same row.
            vSQL = vSQL & " WHERE "
            vSQL = vSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
            vSQL = vSQL & " AND drfNroFilial = " & mdrfNroFilial
            vSQL = vSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            vSQL = vSQL & " AND drfIdentificacao ='" & oLib.CR_fCheckTexto(mdrfIdentificacao) & "'"
            ' If this call fails, the first UPDATE has already been applied. The row can then hold
            ' new values in the first statement's columns and old values in the rest.
            mvarCn.Execute(vSQL)
        End If

        ' This point is reached only when the chosen INSERT, or both UPDATE statements, ran
        ' without raising an error. 0 is the only success code.
        mvarRetorno = 0

' Trata_Fim is the shared exit point. The normal path falls through to it, and the error handler
' resumes here.
Trata_Fim:
        ' This exit keeps the normal path from running on into the error handler below.
        Exit Sub
Trata_erro:
        ' Errors are reported through oErr.CR_TrataErros, which receives the error number, its
        ' description, 0 and a caption naming Salva.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        ' mvarRetorno is set to 2 after reporting, the same code used when the key lookup flag is
        ' not set.
        mvarRetorno = 2
        ' Resume Trata_Fim closes the error handler and continues at the shared exit. The error is
        ' therefore not passed on to the caller, who sees it only through mvarRetorno.
        Resume Trata_Fim
    End Sub
End Class
