''' <summary>
''' Holds one billing record: contact, address, order and payment values, each kept in a private
''' field behind a plain get/set property, with strings starting empty and numbers at zero. The
''' constructor gives the inherited BaseRecord members the table name and primary key column.
''' AccountId links the record to an account, which Account loads through TTS.Accounts on first call
''' and then caches. SetId, Copy and GetTableLevelClassName override base members so that code
''' written against BaseRecord can set the key, create a new instance and get the plural class name
''' without knowing this type.
''' </summary>
Public Class AccountBilling
	Inherits BaseRecord
	''' <summary>
	''' Not initialised, so it stays Guid.Empty until AccountBillingId or SetId assigns a key.
	''' </summary>
	Private m_gudAccountBillingId As Guid
	Private m_strmiddle_initial As String = ""
	Private m_n64sid As Int64 = 0
	Private m_intcart_weight As Int32 = 0
	Private m_strmd5 As String = ""
	Private m_strstate As String = ""
	Private m_strlast_name As String = ""
	Private m_stremail As String = ""
	Private m_strcity As String = ""
	Private m_strstreet_addres As String = ""
	Private m_intproduct_id As Int32 = 0
	Private m_n64order_number As Int64 = 0
	Private m_strip_country As String = ""
	Private m_strcountry As String = ""
	Private m_strmerchant_order_id As String = ""
	Private m_strproduct_description As String = ""
	Private m_strcurrency_code As String = ""
	Private m_strlang As String = ""
	Private m_strdemo As String = ""
	Private m_n64invoice_id As Int64 = 0
	Private m_strpay_method As String = ""
	Private m_intquantity As Int32 = 0
	Private m_strcart_tangible As String = ""
	Private m_dctotal As Decimal = 0D
	Private m_strphone As String = ""
	Private m_strcredit_card_processed As String = ""
	Private m_strzip As String = ""
	Private m_intmerchant_product_id As Int32 = 0
	Private m_strstreet_address2 As String = ""
	Private m_strfirst_name As String = ""
	Private m_strcard_holder_name As String = ""
	''' <summary>
	''' Starts at a preset date rather than Date's default, so an unset CreationDate reads as that
	''' date and never as the year-one minimum.
	''' </summary>
	Private m_dtCreationDate As Date = #1/1/1900#
	''' <summary>
	''' Foreign key that Account uses for its lookup; it is Guid.Empty until assigned.
	''' </summary>
	Private m_gudAccountId As Guid
	''' <summary>
	''' Unlike the other string fields this one has no initialiser, so it holds Nothing, not "",
	''' until set.
	''' </summary>
	Private m_strfixed As String

	''' <summary>
	''' Cache filled by Account; it stays Nothing until the first successful lookup.
	''' </summary>
	Private m_objAccount As TTS.Account

	Public Sub New()
		' Both values are written into fields inherited from BaseRecord, so they are in place
		' before any inherited routine that needs the table or key column runs.
		m_strTableName = "tblAccountBilling"
		m_strPrimaryFieldName = "AccountBillingId"
	End Sub

	Public Property AccountBillingId() As Guid
		Get
			AccountBillingId = m_gudAccountBillingId
		End Get
		Set(Value As Guid)
			m_gudAccountBillingId = Value
		End Set
	End Property
	''' <summary>
	''' Returns Nothing rather than an empty string if it was never set; callers should check before
	''' calling string methods on it.
	''' </summary>
	Public Property fixed() As String
		Get
			fixed = m_strfixed
		End Get
		Set(Value As String)
			m_strfixed = Value
		End Set
	End Property

	Public Property middle_initial() As String
		Get
			middle_initial = m_strmiddle_initial
		End Get
		Set(Value As String)
			m_strmiddle_initial = Value
		End Set
	End Property

	Public Property sid() As Int64
		Get
			sid = m_n64sid
		End Get
		Set(Value As Int64)
			m_n64sid = Value
		End Set
	End Property

	Public Property cart_weight() As Int32
		Get
			cart_weight = m_intcart_weight
		End Get
		Set(Value As Int32)
			m_intcart_weight = Value
		End Set
	End Property

	Public Property md5() As String
		Get
			md5 = m_strmd5
		End Get
		Set(Value As String)
			m_strmd5 = Value
		End Set
	End Property

	Public Property state() As String
		Get
			state = m_strstate
		End Get
		Set(Value As String)
			m_strstate = Value
		End Set
	End Property

	Public Property last_name() As String
		Get
			last_name = m_strlast_name
		End Get
		Set(Value As String)
			m_strlast_name = Value
		End Set
	End Property

	Public Property email() As String
		Get
			email = m_stremail
		End Get
		Set(Value As String)
			m_stremail = Value
		End Set
	End Property

	Public Property city() As String
		Get
			city = m_strcity
		End Get
		Set(Value As String)
			m_strcity = Value
		End Set
	End Property

	''' <summary>
	''' The property keeps the spelling street_addres; renaming it changes the public member name.
	''' </summary>
	Public Property street_addres() As String
		Get
			street_addres = m_strstreet_addres
		End Get
		Set(Value As String)
			m_strstreet_addres = Value
		End Set
	End Property

	Public Property product_id() As Int32
		Get
			product_id = m_intproduct_id
		End Get
		Set(Value As Int32)
			m_intproduct_id = Value
		End Set
	End Property

	Public Property order_number() As Int64
		Get
			order_number = m_n64order_number
		End Get
		Set(Value As Int64)
			m_n64order_number = Value
		End Set
	End Property

	Public Property ip_country() As String
		Get
			ip_country = m_strip_country
		End Get
		Set(Value As String)
			m_strip_country = Value
		End Set
	End Property

	Public Property country() As String
		Get
			country = m_strcountry
		End Get
		Set(Value As String)
			m_strcountry = Value
		End Set
	End Property

	Public Property merchant_order_id() As String
		Get
			merchant_order_id = m_strmerchant_order_id
		End Get
		Set(Value As String)
			m_strmerchant_order_id = Value
		End Set
	End Property

	Public Property product_description() As String
		Get
			product_description = m_strproduct_description
		End Get
		Set(Value As String)
			m_strproduct_description = Value
		End Set
	End Property

	Public Property currency_code() As String
		Get
			currency_code = m_strcurrency_code
		End Get
		Set(Value As String)
			m_strcurrency_code = Value
		End Set
	End Property

	Public Property lang() As String
		Get
			lang = m_strlang
		End Get
		Set(Value As String)
			m_strlang = Value
		End Set
	End Property

	Public Property demo() As String
		Get
			demo = m_strdemo
		End Get
		Set(Value As String)
			m_strdemo = Value
		End Set
	End Property

	Public Property invoice_id() As Int64
		Get
			invoice_id = m_n64invoice_id
		End Get
		Set(Value As Int64)
			m_n64invoice_id = Value
		End Set
	End Property

	Public Property pay_method() As String
		Get
			pay_method = m_strpay_method
		End Get
		Set(Value As String)
			m_strpay_method = Value
		End Set
	End Property

	Public Property quantity() As Int32
		Get
			quantity = m_intquantity
		End Get
		Set(Value As Int32)
			m_intquantity = Value
		End Set
	End Property

	Public Property cart_tangible() As String
		Get
			cart_tangible = m_strcart_tangible
		End Get
		Set(Value As String)
			m_strcart_tangible = Value
		End Set
	End Property

	''' <summary>
	''' Decimal keeps the amount exact, with no binary rounding such as Double would add.
	''' </summary>
	Public Property total() As Decimal
		Get
			total = m_dctotal
		End Get
		Set(Value As Decimal)
			m_dctotal = Value
		End Set
	End Property

	Public Property phone() As String
		Get
			phone = m_strphone
		End Get
		Set(Value As String)
			m_strphone = Value
		End Set
	End Property

	Public Property credit_card_processed() As String
		Get
			credit_card_processed = m_strcredit_card_processed
		End Get
		Set(Value As String)
			m_strcredit_card_processed = Value
		End Set
	End Property

	Public Property zip() As String
		Get
			zip = m_strzip
		End Get
		Set(Value As String)
			m_strzip = Value
		End Set
	End Property

	Public Property merchant_product_id() As Int32
		Get
			merchant_product_id = m_intmerchant_product_id
		End Get
		Set(Value As Int32)
			m_intmerchant_product_id = Value
		End Set
	End Property

	Public Property street_address2() As String
		Get
			street_address2 = m_strstreet_address2
		End Get
		Set(Value As String)
			m_strstreet_address2 = Value
		End Set
	End Property

	Public Property first_name() As String
		Get
			first_name = m_strfirst_name
		End Get
		Set(Value As String)
			m_strfirst_name = Value
		End Set
	End Property

	Public Property card_holder_name() As String
		Get
			card_holder_name = m_strcard_holder_name
		End Get
		Set(Value As String)
			m_strcard_holder_name = Value
		End Set
	End Property

	''' <summary>
	''' VB's Date and System.DateTime are the same type, so this property maps straight onto
	''' m_dtCreationDate.
	''' </summary>
	Public Property CreationDate() As System.DateTime
		Get
			CreationDate = m_dtCreationDate
		End Get
		Set(Value As System.DateTime)
			m_dtCreationDate = Value
		End Set
	End Property

	Public Property AccountId() As Guid
		Get
			AccountId = m_gudAccountId
		End Get
		Set(Value As Guid)
			m_gudAccountId = Value
		End Set
	End Property

	''' <summary>
	''' Lazy loader: the first call looks up the account by AccountId, and later calls return the
	''' cached object.
	''' </summary>
	Public Function Account() As TTS.Account
		' After caching, changing AccountId does not refresh the result; the old account is still
		' returned until m_objAccount is cleared.
		If m_objAccount Is Nothing Then
			Dim objParents As New TTS.Accounts
			' GetById receives the Guid as text. CType throws InvalidCastException if the result
			' is not a TTS.Account; if the result is Nothing, the cache stays empty and the next
			' call looks it up again.
			m_objAccount = CType(objParents.GetById(m_gudAccountId.ToString), TTS.Account)
		End If
		Account = m_objAccount
	End Function

	''' <summary>
	''' Lets base-class code assign a new key without knowing this type's property name; it only
	''' writes AccountBillingId.
	''' </summary>
	Public Overrides Sub SetId(PKId As Guid)
		Me.AccountBillingId = PKId
	End Sub

	''' <summary>
	''' With bClone False the result is a new record with default field values. With True the new
	''' object goes to the inherited Clone, which fills it in.
	''' </summary>
	Public Overrides Function Copy(Optional bClone As Boolean = False) As Object
		Dim objCopy As New TTS.AccountBilling
		If bClone Then
			Clone(objCopy)
		End If
		Copy = objCopy
	End Function

	Public Overrides Function GetTableLevelClassName() As String
		' Returns the plural name, matching the TTS.Accounts naming used in Account.
		GetTableLevelClassName = "AccountBillings"
	End Function
End Class
