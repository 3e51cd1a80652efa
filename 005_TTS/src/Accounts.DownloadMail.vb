Imports System.Net
Imports System.Net.Mail
Imports System.Text

Imports TTSL


Partial Public Class Accounts
    Inherits BaseTable

#Region "Email Templates"

    Private Sub SendEmailUsingThread(args As Object)
        Dim objAccount As Account = args(0)
        Dim Credientials As NetworkCredential
        Dim mailMsg As MailMessage
        Dim smtpClient As SmtpClient


        Dim strFrom As String
        Dim strTo As String

        Try


            Dim strEmailContent As String = ""

            If objAccount.UserInterfaceLanguageId.ToString = "ru-RU" Then

                If objAccount.PackageId.ToString = "01e99464-a19a-4278-8eb9-3b01a0bf5932" Then


                    strEmailContent &= "<strong>Привет " & objAccount.FirstName & " " & objAccount.MiddleName & " " & objAccount.LastName & ",</strong><br/>"

                    strEmailContent &= "добро пожаловать на ваш BraveTra Бесплатная 30 - дневная пробная версия Загружаемые версии приложений счет! <br/>"


                    strEmailContent &= "Ваше Судебная счет в полном объеме для 30 дней с даты этого электронная почта, и закончится " & objAccount.ExpiryDate.ToLongDateString & ". <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>СУДЕБНОЕ РАЗБИРАТЕЛЬСТВО ВХОД В СИСТЕМУ ДЕТАЛИ</strong>   <br/>"


                    strEmailContent &= "Нажмите для <a href='https://www.vendor.example/downloads.aspx?AccountId=" & objAccount.AccountId.ToString & "'>скачать</a> приложение  BraveTra . После установки приложения на локальном компьютере введите следующую информацию в полях активации ключа, & пароль: <br/>"



                    strEmailContent &= "Локальный компьютер URL = http://localhost/bravetra/login.aspx <br/>"
                    strEmailContent &= "Ключ Активации = " & objAccount.InitialKey & " (Только первый раз) <br/>"
                    strEmailContent &= "Адрес Электронной Почты = " & objAccount.EmailAddress & "<br/>"
                    strEmailContent &= "пароль = " & objEncryptionPassword.PerformDecryption(objAccount.Password) & "<br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>НАЧИНАЕМ</strong> <br/>"

                    strEmailContent &= "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение . Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"

                    strEmailContent &= "Ваше BraveTra Судебная загружаемых приложений аккаунт полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь , вы можете:  <br/>"

                    strEmailContent &= "•	E-mail: support@vendor.example  <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>ПОКУПКА BRAVETRA</strong> <br/>"

                    strEmailContent &= "BraveTra доступен как: <br/>"

                    strEmailContent &= "•	Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                    strEmailContent &= "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"

                    strEmailContent &= "(от USD $ 180 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"

                    strEmailContent &= "•	Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                    strEmailContent &= "(от 25 долларов США / - в месяц за пользователя для стандартного пакета)  <br/>"

                    strEmailContent &= "(от USD $ 1500 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"

                    strEmailContent &= "•	С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                    strEmailContent &= "(связаться sales@vendor.example для цитатой)  <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "Спасибо , что нашли время , чтобы оценить BraveTra. Если мы можем быть любой дальнейшей помощи во время вашего процесса оценки , пожалуйста, не стесняйтесь, напишите / свяжитесь с нами. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "with respect, <br/>"
                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>BraveTra продажа</strong> <br/>"
                    strEmailContent &= "Email:      sales@vendor.example <br/>"
                    strEmailContent &= "Phone:       <br/>"


                    strFrom = "postmaster@vendor.example"
                    strTo = objAccount.EmailAddress
                    mailMsg = New MailMessage(New MailAddress(strFrom.Trim), New MailAddress(strTo))
                    mailMsg.BodyEncoding = Encoding.UTF8
                    mailMsg.Subject = "BraveTra Бесплатная 30 - дневная пробная версия - www.vendor.example"
                    mailMsg.Body = strEmailContent
                    mailMsg.Priority = MailPriority.Normal
                    mailMsg.IsBodyHtml = True

                    smtpClient = New SmtpClient

                    Credientials = New NetworkCredential("postmaster@vendor.example", "YOUR_SMTP_PASSWORD")

                    smtpClient.Host = "mail.vendor.example"
                    smtpClient.UseDefaultCredentials = False
                    smtpClient.Credentials = Credientials

                    smtpClient.Send(mailMsg)


                ElseIf (objAccount.PackageId.ToString = "a8007e3f-8fea-40cf-9a53-53f1b35398ba" Or objAccount.PackageId.ToString = "bf4242d8-2aac-48ca-9a1a-0f93cf274059") Then

                    Dim strSubject As String = ""
                    Dim strEmail As String = ""

                    strSubject = "BraveTra загружаемое приложение - активированный!- www.vendor.example"

                    strEmail &= "<strong>Привет " & objAccount.FirstName & " " & objAccount.MiddleName & " " & objAccount.LastName & ",</strong><br/>"

                    strEmail &= "добро пожаловать на ваш BraveTra Бесплатная 30 - дневная пробная версия Загружаемые версии приложений счет! <br/>"

                    strEmail &= "Ваша учетная запись полностью оперативный для " & objAccount.NumberOfUser & " количество пользователей. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>TRIAL LOGON DETAILS</strong>   <br/>"

                    strEmail &= "Нажмите для <a href='https://www.vendor.example/downloads.aspx?AccountId=" & objAccount.AccountId.ToString & "'>скачать</a> приложение  BraveTra . После установки приложения на локальном компьютере введите следующую информацию в полях активации ключа, & пароль: <br/>"


                    strEmail &= "Local Machine URL = http://localhost/bravetra/login.aspx <br/>"
                    strEmail &= "Ключ Активации = " & objAccount.InitialKey & " (Только первый раз) <br/>"
                    strEmail &= "Адрес Электронной Почты = " & objAccount.EmailAddress & "<br/>"
                    strEmail &= "пароль = " & objEncryptionPassword.PerformDecryption(objAccount.Password) & "<br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>НАЧИНАЕМ</strong> <br/>"

                    strEmail &= "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение . Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"

                    strEmail &= "Ваше BraveTra Судебная загружаемых приложений аккаунт полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь , вы можете:  <br/>"

                    strEmail &= "•	E-mail: support@vendor.example  <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>ПОКУПКА BRAVETRA</strong> <br/>"

                    strEmail &= "BraveTra доступен как: <br/>"

                    strEmail &= "•	Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                    strEmail &= "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                    strEmail &= "(от USD $ 180 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                    strEmail &= "•	Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                    strEmail &= "(от 25 долларов США / - в месяц за пользователя для стандартного пакета)  <br/>"
                    strEmail &= "(от USD $ 1500 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                    strEmail &= "•	С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                    strEmail &= "(связаться sales@vendor.example для цитатой)  <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "Спасибо , что нашли время , чтобы оценить BraveTra. Если мы можем быть любой дальнейшей помощи во время вашего процесса оценки , пожалуйста, не стесняйтесь, напишите / свяжитесь с нами. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "with respect, <br/>"
                    strEmail &= " <br/>"

                    strEmail &= "<strong>BraveTra продажа</strong> <br/>"
                    strEmail &= "Email:      sales@vendor.example <br/>"
                    strEmail &= "Phone:       <br/>"

                    strFrom = "postmaster@vendor.example"
                    strTo = objAccount.EmailAddress
                    mailMsg = New MailMessage(New MailAddress(strFrom.Trim), New MailAddress(strTo))
                    mailMsg.BodyEncoding = Encoding.UTF8
                    mailMsg.Subject = strSubject
                    mailMsg.Body = strEmail
                    mailMsg.Priority = MailPriority.Normal
                    mailMsg.IsBodyHtml = True

                    smtpClient = New SmtpClient

                    Credientials = New NetworkCredential("postmaster@vendor.example", "YOUR_SMTP_PASSWORD")

                    smtpClient.Host = "mail.vendor.example"
                    smtpClient.UseDefaultCredentials = False
                    smtpClient.Credentials = Credientials

                    smtpClient.Send(mailMsg)

                End If

            Else

                If objAccount.PackageId.ToString = "01e99464-a19a-4278-8eb9-3b01a0bf5932" Then


                    strEmailContent &= "<strong>Hi " & objAccount.FirstName & " " & objAccount.MiddleName & " " & objAccount.LastName & ",</strong><br/>"

                    strEmailContent &= "Welcome to your BraveTra Free 30-day Trial Downloadable Version Application Account! <br/>"

                    strEmailContent &= "Your Trial account is fully operational for 30-days from the date of this email, and will end on " & objAccount.ExpiryDate.ToLongDateString & ". <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>TRIAL LOGON DETAILS</strong>   <br/>"


                    strEmailContent &= "Click for <a href='https://www.vendor.example/downloads.aspx?AccountId=" & objAccount.AccountId.ToString & "'>download</a> the BraveTra application. After installation of application at local machine enter the following details in Activation Key, Login & Password fields: <br/>"

                    strEmailContent &= "Local Machine URL = http://localhost/bravetra/login.aspx <br/>"
                    strEmailContent &= "Activation Key = " & objAccount.InitialKey & " (First time only) <br/>"
                    strEmailContent &= "Email Address = " & objAccount.EmailAddress & "<br/>"
                    strEmailContent &= "Password = " & objEncryptionPassword.PerformDecryption(objAccount.Password) & "<br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>GETTING STARTED</strong> <br/>"

                    strEmailContent &= "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>NEED MORE HELP?</strong>  <br/>"

                    strEmailContent &= "Your BraveTra Trial Downloadable application Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"

                    strEmailContent &= "•	Email: support@vendor.example  <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>PURCHASING BRAVETRA</strong> <br/>"

                    strEmailContent &= "BraveTra is available as: <br/>"

                    strEmailContent &= "•	A fully-online timesheet solution offered on a low cost monthly subscription.  <br/>"
                    strEmailContent &= "(from USD$ 8/- per month per user for a Standard Package)  <br/>"

                    strEmailContent &= "(from USD$ 180/- per month per unlimited users for a Enterprise  Package)  <br/>"

                    strEmailContent &= "•	A downloadable licensed package that you deploy In-House.  <br/>"
                    strEmailContent &= "(from USD$ 25/- per month per user for a Standard Package)  <br/>"

                    strEmailContent &= "(from USD$ 1500/- per month per unlimited users for a Enterprise  Package)  <br/>"

                    strEmailContent &= "•	A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                    strEmailContent &= "(contact sales@vendor.example  for a quote)  <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "For further information on pricing options and plans view our complete pricing online. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "Thank you for taking the time to evaluate BraveTra. If we can be of any further assistance during your evaluation process then please don't hesitate to email/contact us. <br/>"

                    strEmailContent &= " <br/>"

                    strEmailContent &= "Best regards, <br/>"
                    strEmailContent &= " <br/>"

                    strEmailContent &= "<strong>BraveTra Sales</strong> <br/>"
                    strEmailContent &= "Email:      sales@vendor.example <br/>"
                    strEmailContent &= "Phone:       <br/>"


                    strFrom = "postmaster@vendor.example"
                    strTo = objAccount.EmailAddress
                    mailMsg = New MailMessage(New MailAddress(strFrom.Trim), New MailAddress(strTo))
                    mailMsg.BodyEncoding = Encoding.Default
                    mailMsg.Subject = "BraveTra Free 30-day Trial - www.vendor.example"
                    mailMsg.Body = strEmailContent
                    mailMsg.Priority = MailPriority.Normal
                    mailMsg.IsBodyHtml = True

                    smtpClient = New SmtpClient

                    Credientials = New NetworkCredential("postmaster@vendor.example", "YOUR_SMTP_PASSWORD")

                    smtpClient.Host = "mail.vendor.example"
                    smtpClient.UseDefaultCredentials = False
                    smtpClient.Credentials = Credientials

                    smtpClient.Send(mailMsg)

                ElseIf (objAccount.PackageId.ToString = "a8007e3f-8fea-40cf-9a53-53f1b35398ba" Or objAccount.PackageId.ToString = "bf4242d8-2aac-48ca-9a1a-0f93cf274059") Then

                    Dim strSubject As String = ""
                    Dim strEmail As String = ""

                    strSubject = "BraveTra Downloadable Application - Activated!- www.vendor.example"

                    strEmail &= "<strong>Hi " & objAccount.FirstName & " " & objAccount.MiddleName & " " & objAccount.LastName & ",</strong><br/>"

                    strEmail &= "Welcome to your BraveTra Downloadable Application Account! <br/>"

                    strEmail &= "Your account is fully operational for " & objAccount.NumberOfUser & " number of users. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>TRIAL LOGON DETAILS</strong>   <br/>"

                    strEmail &= "Click for <a href='https://www.vendor.example/downloads.aspx?AccountId=" & objAccount.AccountId.ToString & "'>download</a> the BraveTra application. After installation of application at local machine enter the following details in Activation Key, Login & Password fields: <br/>"


                    strEmail &= "Local Machine URL = http://localhost/bravetra/login.aspx <br/>"
                    strEmail &= "Activation Key = " & objAccount.InitialKey & " (First time only) <br/>"
                    strEmail &= "Email Address = " & objAccount.EmailAddress & "<br/>"
                    strEmail &= "Password = " & objEncryptionPassword.PerformDecryption(objAccount.Password) & "<br/>"


                    strEmail &= " <br/>"

                    strEmail &= "<strong>GETTING STARTED</strong> <br/>"

                    strEmail &= "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>NEED MORE HELP?</strong>  <br/>"

                    strEmail &= "Your BraveTra Trial Downloadable application Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"

                    strEmail &= "•	Email: support@vendor.example  <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "<strong>PURCHASING BRAVETRA</strong> <br/>"

                    strEmail &= "BraveTra is available as: <br/>"

                    strEmail &= "•	A fully-online timesheet solution offered on a low cost monthly subscription.  <br/>"
                    strEmail &= "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                    strEmail &= "(from USD$ 180/- per month per unlimited users for a Enterprise  Package)  <br/>"
                    strEmail &= "•	A downloadable licensed package that you deploy In-House.  <br/>"
                    strEmail &= "(from USD$ 25/- per month per user for a Standard Package)  <br/>"
                    strEmail &= "(from USD$ 1500/- per month per unlimited users for a Enterprise  Package)  <br/>"
                    strEmail &= "•	A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                    strEmail &= "(contact sales@vendor.example  for a quote)  <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "For further information on pricing options and plans view our complete pricing online. <br/>"

                    strEmail &= " <br/>"

                    strEmail &= "Best regards, <br/>"
                    strEmail &= " <br/>"

                    strEmail &= "<strong>BraveTra Sales</strong> <br/>"
                    strEmail &= "Email:      sales@vendor.example <br/>"
                    strEmail &= "Phone:       <br/>"

                    strFrom = "postmaster@vendor.example"
                    strTo = objAccount.EmailAddress
                    mailMsg = New MailMessage(New MailAddress(strFrom.Trim), New MailAddress(strTo))
                    mailMsg.BodyEncoding = Encoding.Default
                    mailMsg.Subject = strSubject
                    mailMsg.Body = strEmail
                    mailMsg.Priority = MailPriority.Normal
                    mailMsg.IsBodyHtml = True

                    smtpClient = New SmtpClient

                    Credientials = New NetworkCredential("postmaster@vendor.example", "YOUR_SMTP_PASSWORD")

                    smtpClient.Host = "mail.vendor.example"
                    smtpClient.UseDefaultCredentials = False
                    smtpClient.Credentials = Credientials

                    smtpClient.Send(mailMsg)

                End If

            End If

        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
        Finally
            If mailMsg IsNot Nothing Then mailMsg.Dispose()
            If smtpClient IsNot Nothing Then smtpClient.Dispose()
        End Try


    End Sub

#End Region

End Class


#Region "Class: AccountType"

Public Class AccountType
    Inherits BaseRecord
#Region " Class Member Declarations "
    Private m_gudAccountTypeId As Guid
    Private m_strName As String = ""
#End Region
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblAccountType"
        Me.m_strPrimaryFieldName = "AccountTypeId"
    End Sub

    Public Property AccountTypeId() As Guid
        Get
            Return m_gudAccountTypeId
        End Get
        Set(ByVal Value As Guid)
            m_gudAccountTypeId = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property


    ' Sets the Primary Key of this record
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.AccountTypeId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim dbgChild As New AccountType
        If bClone = True Then
            Clone(dbgChild)
        End If

        Return dbgChild
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "AccountTypes"
    End Function

End Class
#End Region

#Region "Class: AccountTypes"

Public Class AccountTypes
    Inherits BaseTable

    Public Sub New()
        MyBase.New(New AccountType)
    End Sub

#Region "Methods: Public"
    Public Function GetAccountTypeDataTable(Optional ByVal gudAccountTypeId As String = "", Optional ByVal strName As String = "", Optional ByVal strfield As String() = Nothing, Optional ByVal strJoin As String() = Nothing) As DataTable
        Dim strSql As String = " SELECT "
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If strfield Is Nothing Then
            strSql &= " * FROM " & Me.objBaseRecordObject.GetTableName()
        Else
            Dim intCurrent As Integer = 0
            For Each strFieldItem As String In strfield
                If intCurrent = strfield.Count - 1 Then
                    strSql &= strFieldItem & " FROM " & Me.objBaseRecordObject.GetTableName()
                Else
                    strSql &= strFieldItem & ", "
                End If
                intCurrent += 1
            Next
        End If

        If Not strJoin Is Nothing Then
            For Each strjoinlist As String In strJoin
                strSql &= " " & strjoinlist
            Next

        End If

        If gudAccountTypeId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountTypeId = '" & gudAccountTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        strSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        strSql &= " ORDER BY " & strTableName & ".Name "

        Return GetDataSet(strSql).Tables(0)

    End Function


    Public Function GetAccountTypes(Optional ByVal gudAccountTypeId As String = "", Optional ByVal strName As String = "") As ArrayList
        Dim strSql As String = " SELECT * FROM " & Me.objBaseRecordObject.GetTableName()
        Dim strTableName As String = Me.objBaseRecordObject.GetTableName()
        Dim strWhere As String = ""

        If gudAccountTypeId.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".AccountTypeId = '" & gudAccountTypeId.Replace("'", "''") & "'"
        End If
        If strName.Length > 0 Then
            strWhere &= Microsoft.VisualBasic.IIf(strWhere = "", "", " and ")
            strWhere &= " " & strTableName & ".Name like '%" & strName.Replace("'", "''") & "%'"
        End If

        strSql &= Microsoft.VisualBasic.IIf(strWhere = "", "", " where") & strWhere
        strSql &= " ORDER BY " & strTableName & ".Name "

        Return Search(strSql)

    End Function

    Public Function DeleteAccountType(ByVal gudAccountTypeId As String) As Boolean
        Dim strSQL As String
        strSQL = " Delete from " & Me.objBaseRecordObject.GetTableName() & " where " & Me.objBaseRecordObject.GetPrimaryFieldName() & " = '" & gudAccountTypeId.Replace("'", "''") & "'"
        Return ExecuteSQL(strSQL)

    End Function


#End Region

End Class
#End Region

#Region "Class: ApplicationPayment"

Public Class ApplicationPayment
    Inherits BaseRecord
#Region " Class Member Declarations "
    Private m_gudApplicationPaymentId As Guid
    Private m_intTwoCoId As Integer = 0
    Private m_intProductId As Integer = 0
    Private m_strName As String = ""
    Private m_gudMonthlyPackageId As Guid
    Private m_gudPackageId As Guid
    Private m_dcAmount As Decimal = 0

    'Database objects
    Private m_objMonthlyPackage As MonthlyPackage
    Private m_objPackage As Package
#End Region
    Public Sub New()
        MyBase.New()
        Me.m_strTableName = "tblApplicationPayment"
        Me.m_strPrimaryFieldName = "ApplicationPaymentId"
    End Sub

    Public Property ApplicationPaymentId() As Guid
        Get
            Return m_gudApplicationPaymentId
        End Get
        Set(ByVal Value As Guid)
            m_gudApplicationPaymentId = Value
        End Set
    End Property
    Public Property TwoCoId() As Integer
        Get
            Return m_intTwoCoId
        End Get
        Set(ByVal Value As Integer)
            m_intTwoCoId = Value
        End Set
    End Property
    Public Property ProductId() As Integer
        Get
            Return m_intProductId
        End Get
        Set(ByVal Value As Integer)
            m_intProductId = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
    Public Property MonthlyPackageId() As Guid
        Get
            Return m_gudMonthlyPackageId
        End Get
        Set(ByVal Value As Guid)
            m_gudMonthlyPackageId = Value
        End Set
    End Property
    Public Property PackageId() As Guid
        Get
            Return m_gudPackageId
        End Get
        Set(ByVal Value As Guid)
            m_gudPackageId = Value
        End Set
    End Property
    Public Property Amount() As Decimal
        Get
            Return m_dcAmount
        End Get
        Set(ByVal Value As Decimal)
            m_dcAmount = Value
        End Set
    End Property


    Public Function MonthlyPackage() As MonthlyPackage
        If m_objMonthlyPackage Is Nothing Then
            Dim obj As New MonthlyPackages
            m_objMonthlyPackage = obj.GetById(m_gudMonthlyPackageId.ToString)
        End If
        Return m_objMonthlyPackage
    End Function
    Public Function Package() As Package
        If m_objPackage Is Nothing Then
            Dim obj As New Packages
            m_objPackage = obj.GetById(m_gudPackageId.ToString)
        End If
        Return m_objPackage
    End Function

    ' Sets the Primary Key of this record
    Public Overrides Sub SetId(ByVal PKId As System.Guid)
        Me.ApplicationPaymentId = PKId
    End Sub

    Public Overrides Function Copy(Optional ByVal bClone As Boolean = False) As Object
        Dim dbgChild As New ApplicationPayment
        If bClone = True Then
            Clone(dbgChild)
        End If

        Return dbgChild
    End Function

    Public Overrides Function GetTableLevelClassName() As String
        Return "ApplicationPayments"
    End Function

End Class
#End Region
