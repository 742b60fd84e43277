Imports System.Runtime.Serialization

''' <summary>
''' The service side's names that the generated contract (TELTANORAttachService/Reference.vb) uses:
''' the application and document type enumerations, the socket server names and the global socket
''' information. The callers name the same applications and document types in more than one way;
''' each alias has the value of the member it stands for, so GetAppIDCode and GetDocTypeCode give
''' every alias the code of that member.
''' </summary>
Public Interface IAttachService

    Enum AttachmentAppID
        Accounts_Payable = 1
        Vendors = 2
        G_LedgerFAA = 3
        G_LedgerSTARS = 4
        GeneralLedger = 5
        Payroll = 6
        Retirement = 7
        Benefits = 8

        mAcctsPayable = Accounts_Payable
        mAcctsRec = Vendors
        mFA = G_LedgerFAA
        mInv = G_LedgerSTARS
        mGL = GeneralLedger
        mPayroll = Payroll
        mHR = Benefits
    End Enum

    Enum AttachmentDocType
        NotSpecified = 0
        ChangeOrder = 1
        LegalBid = 2
        Clearances = 3
        Payment = 4
        Voucher = 5
        PO = 6
        Requisition = 7
        Receiving_Damage = 8
        Error_Payment = 9
        Time_Cards = 10
        Contract = 11
        Other = 12
        W9 = 13
        BudgetAmendment = 14
        Fees = 15
        SaleAmendment = 16
        BudgetInvoice = 17
        BudgetOrder = 18
        CashInvoice = 19
        CreditMemo = 20
        Invoice = 21
        SalesOrder = 22
        SalesReturn = 23
        Stock = 24
        Deposit = 25
        JournalEntry = 26
        FixedAssets = 27
        TimeCard = 28
        Paycheck = 29
        GLQuery = 30
        ExpOfRev = 31
        CashFlow = 32
        BalanceSheet = 33

        ' Accounts payable
        mAcctsPayable_OnlyRequisitions = Requisition
        mAcctsPayable_OnlyVouchers = PO
        mAcctsPayable_OnlyVendors = Payment
        mAcctsPayable_OnlyCreditMemo = ChangeOrder
        mAcctsPayable_OnlyLiabilities = LegalBid
        mAcctsPayable_OnlyPayablesPayments = Clearances
        mAcctsPayable_OnlyPayVouchers = Voucher
        mAcctsPayable_OnlyRevolvingCash = Receiving_Damage
        mAcctsPayable_OnlySetupPayables = Error_Payment
        mAcctsPayable_OnlyTravClaims = Time_Cards
        mAcctsPayable_OnlyAPBatch = BudgetAmendment
        ' Accounts receivable
        mAcctsRec_OnlyContracts = Contract
        ' Inventory
        mInv_OnlyAdjustment = SaleAmendment
        mInv_OnlyBackIssue = BudgetInvoice
        mInv_OnlyBackOrder = BudgetOrder
        mInv_OnlyCancelledIssue = CashInvoice
        mInv_OnlyCredit = CreditMemo
        mInv_OnlyIssue = Invoice
        mInv_OnlySales = SalesOrder
        mInv_OnlyReceipts = SalesReturn
        mInv_OnlyStockItem = Stock
        ' General ledger
        mGL_OnlyDepositCash = Deposit
        mGL_OnlyJournalEntries = JournalEntry
        mGL_OnlyCashXFers_TF = FixedAssets
        mGL_OnlyCashXFers_TV = TimeCard
        ' Payroll
        mPayroll_OnlyTransfers = Paycheck
        mPayroll_OnlyTransfersXFund = GLQuery
        ' Human resources
        mHR_NewPosition = ExpOfRev
        mHR_Replacement = CashFlow
        mHR_ExtraTime = BalanceSheet
    End Enum

    Enum ServerType
        NotSpecified = 0
    End Enum

    Enum ServerNames
        NotSpecified = 0
    End Enum

    ''' <summary>
    ''' The signed-on user's fiscal year and district, as the control center holds them.
    ''' </summary>
    <DataContract>
    Class GlobalSocketInfo
        <DataMember> Public Property UserYear As String = ""
        <DataMember> Public Property UserDiNo As Integer
    End Class

End Interface
