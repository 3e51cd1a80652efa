Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Mail
Imports TTSL.Errors

Partial Public Class Accounts
    Inherits BaseTable

#Region "Public Methods"

#Region "Add / Update / Upsert Methods"

#End Region

#Region "Sign Up Process"

#Region "Dot Net Emails"

    Private Sub SendEmail(ByVal objEmployee As Employee, ByVal ObjAccount As Account, Optional strMonthlyPackage As String = "")

        If ObjAccount.UserInterfaceLanguageId.ToString() = "ru-RU" Then

            '----------------------------------------------------------------------------------'
            'Get activated package type
            '----------------------------------------------------------------------------------'
            Select Case objEmployee.Account().PackageId.ToString()
                '----------------------------------------------------------------------------------'
                'Case Trial Package
                '----------------------------------------------------------------------------------'
                Case "334cc5cb-9a2e-4e37-8fd9-3611967fb94a"

                    Dim strBody As String = ""
                    strBody = "<strong>Привет " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                    strBody = strBody & "Добро пожаловать на BraveTra бесплатный суда онлайн учетной записи службы! <br/>"
                    strBody = strBody & "Ваше Учебный счет в полном объеме с 5 бесплатных пользователей и в течение неограниченного времени с момента этого сообщения. <br/>"
                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>СУДЕБНОЕ РАЗБИРАТЕЛЬСТВО ВХОД В СИСТЕМУ ДЕТАЛИ</strong>   <br/>"
                    strBody = strBody & "Перейти к  www.webportal.example/app/Login.aspx  и введите следующую информацию в Вход и Пароль областях: <br/>"
                    strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                    strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                    strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение . Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                    strBody = strBody & "Ваше BraveTra Судебная загружаемых приложений аккаунт полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь , вы можете:  <br/>"
                    strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                    strBody = strBody & "BraveTra доступен как: <br/>"
                    strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                    strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                    strBody = strBody & "(от USD $ 180 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                    strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                    strBody = strBody & "(от 25 долларов США / - в месяц за пользователя для стандартного пакета)  <br/>"
                    strBody = strBody & "(от USD $ 1500 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                    strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                    strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "Спасибо , что нашли время , чтобы оценить BraveTra. Если мы можем быть любой дальнейшей помощи во время вашего процесса оценки , пожалуйста, не стесняйтесь, напишите / свяжитесь с нами. <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "with respect, <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                    strBody = strBody & "Email:      sales@webportal.example <br/>"
                    strBody = strBody & "Phone:       <br/>"

                    Dim strEmailFrom As String = "postmaster@webportal.example"
                    Dim strEmailTo As String = objEmployee.EmailAddress

                    Dim objMailMessage As New MailMessage(New MailAddress(strEmailFrom.Trim()), New MailAddress(strEmailTo))
                    objMailMessage.BodyEncoding = System.Text.Encoding.UTF8
                    objMailMessage.Subject = "BraveTra Бесплатная Пробная Версия - www.webportal.example"
                    objMailMessage.Body = strBody
                    objMailMessage.Priority = MailPriority.Normal
                    objMailMessage.IsBodyHtml = True

                    Dim client As New SmtpClient
                    Dim SMTP_UserAuthentication As New NetworkCredential("postmaster@webportal.example", "SMTP_PASSWORD")
                    client.Host = "mail.webportal.example"
                    client.UseDefaultCredentials = False
                    client.Credentials = SMTP_UserAuthentication
                    Try
                        client.Send(objMailMessage)
                    Finally
                        objMailMessage.Dispose()
                        client.Dispose()
                    End Try
            End Select
        Else

            '----------------------------------------------------------------------------------'
            'Get activated package type
            '----------------------------------------------------------------------------------'
            Select Case objEmployee.Account().PackageId.ToString()
                '----------------------------------------------------------------------------------'
                'Case Trial Package
                '----------------------------------------------------------------------------------'
                Case "334cc5cb-9a2e-4e37-8fd9-3611967fb94a"

                    Dim strBody As String = ""
                    strBody = "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                    strBody = strBody & "Welcome to your BraveTra Free Trial Online Service Account! <br/>"
                    strBody = strBody & "Your Trial account is fully operational with 5 Free Users and for Unlimited Time from the date of this email. <br/>"
                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>TRIAL LOGON DETAILS</strong>   <br/>"
                    strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                    strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                    strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                    strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                    strBody = strBody & "Your BraveTra Trial Downloadable application Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                    strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                    strBody = strBody & "BraveTra is available as: <br/>"
                    strBody = strBody & "•" & vbTab & "A fully-online timesheet solution offered on a low cost monthly subscription.  <br/>"
                    strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                    strBody = strBody & "(from USD$ 180/- per month per unlimited users for a Enterprise  Package)  <br/>"
                    strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                    strBody = strBody & "(from USD$ 25/- per month per user for a Standard Package)  <br/>"
                    strBody = strBody & "(from USD$ 1500/- per month per unlimited users for a Enterprise  Package)  <br/>"
                    strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                    strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                    strBody = strBody & " <br/>"

                    strBody = strBody & "Thank you for taking the time to evaluate BraveTra. If we can be of any further assistance during your evaluation process then please don't hesitate to email/contact us. <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "Best regards, <br/>"

                    strBody = strBody & " <br/>"
                    strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                    strBody = strBody & "Email:      sales@webportal.example <br/>"
                    strBody = strBody & "Phone:       <br/>"

                    Dim strEmailFrom As String = "postmaster@webportal.example"
                    Dim strEmailTo As String = objEmployee.EmailAddress

                    Dim objMailMessage As New MailMessage(New MailAddress(strEmailFrom.Trim()), New MailAddress(strEmailTo))
                    objMailMessage.BodyEncoding = System.Text.Encoding.Default
                    objMailMessage.Subject = "BraveTra Free Trial - www.webportal.example"
                    objMailMessage.Body = strBody
                    objMailMessage.Priority = MailPriority.Normal
                    objMailMessage.IsBodyHtml = True

                    Dim client As New SmtpClient
                    Dim SMTP_UserAuthentication As New NetworkCredential("postmaster@webportal.example", "SMTP_PASSWORD")
                    client.Host = "mail.webportal.example"
                    client.UseDefaultCredentials = False
                    client.Credentials = SMTP_UserAuthentication
                    Try
                        client.Send(objMailMessage)
                    Finally
                        objMailMessage.Dispose()
                        client.Dispose()
                    End Try

            End Select

        End If


        '----------------------------------------------------------------------------------'
        'After the successfull payment from payment page then to hosted timesheet
        '----------------------------------------------------------------------------------'
        If (objEmployee.Account().PackageId.ToString() = "1671513e-b01c-4343-8c16-94a2dc1395c4" Or objEmployee.Account().PackageId.ToString() = "68ac48eb-bc37-4371-8c8c-e20c62128704") Then
            '----------------------------------------------------------------------------------'

            Dim strSubject As String = ""
            Dim strBody As String = ""

            If ObjAccount.UserInterfaceLanguageId.ToString() = "ru-RU" Then
                '----------------------------------------------------------------------------------'
                'Get activated package type
                '----------------------------------------------------------------------------------'
                Select Case strMonthlyPackage
                    '----------------------------------------------------------------------------------'
                    'Case 1 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "d1451d4f-714e-4961-ab4e-d4573b80ef70"
                        strSubject = "BraveTra 1 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 1 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 1 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 3 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "24e7c07d-6a94-4441-8852-d9da8fe5bf6a"
                        strSubject = "BraveTra 3 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 3 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 3 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 6 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "fb396abf-b4f1-4b4b-910a-1686af375df7"
                        strSubject = "BraveTra 6 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 6 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 6 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 12 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "fbb4c84d-98e1-4342-a836-8f88e7df8078"
                        strSubject = "BraveTra 12 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 12 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 12 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 24 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "e8da3cf9-8371-4869-b1fd-a202c9328667"
                        strSubject = "BraveTra 24 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 24 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 24 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 60 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "f0056d27-f76d-4269-903d-bf2a83f6d62c"
                        strSubject = "BraveTra 60 месяц пакет активированный!- www.webportal.example"

                        strBody = strBody & "<strong>здравствуйте " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Добро пожаловать в ваш BraveTra 60 месяц пакет В Доме- услуг счет! <br/>"
                        strBody = strBody & "Ваш счет в полном объеме за 60 месяц с даты этого письма и закончится на " & objEmployee.Account().ExpiryDate.ToLongDateString() & " для " & objEmployee.Account().NumberOfUser & " Количество пользователей. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ВХОД ДЕТАЛИ</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx и введите следующую информацию в Вход и Пароль областях: <br/>"
                        strBody = strBody & "Адрес Электронной Почты = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "пароль = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НАЧИНАЕМ</strong> <br/>"
                        strBody = strBody & "Чтобы помочь вам начать работу , пожалуйста, обратитесь к справке в верхней строке меню , когда вы входите в приложение. Следуйте шаг за шагом инструкции о том, как настроить Сегодня Timehsheet для вашего бизнеса. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>НУЖНА ДОПОЛНИТЕЛЬНАЯ ПОМОЩЬ?</strong>  <br/>"
                        strBody = strBody & "Ваш BraveTra Хостинг Обслуживание счета полностью поддерживается BraveTra Центром поддержки. Если вам нужна помощь, вы можете:  <br/>"
                        strBody = strBody & "•" & vbTab & "E-mail: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>ПОКУПКА BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra доступен как: <br/>"
                        strBody = strBody & "•" & vbTab & "Полностью онлайн timesheet решение предложенный на низкой стоимости ежемесячно подписка.  <br/>"
                        strBody = strBody & "(от USD $ 8 / - в месяц на пользователя за стандартный пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "Загружаемые лицензионный пакет развертывать в доме.  <br/>"
                        strBody = strBody & "(от USD $ 150 / - в месяц за неограниченное число пользователей для предприятия Пакет)  <br/>"
                        strBody = strBody & "•" & vbTab & "С учетом пользовательское решение для клиентов, которые имеют особые timesheet требования .  <br/>"
                        strBody = strBody & "(связаться sales@webportal.example для цитатой)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Для получения дополнительной информации о ценах варианты и планы просмотрите наш полный цены онлайн. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "with respect, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra продажа</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                End Select

            Else
                '----------------------------------------------------------------------------------'
                'Get activated package type
                '----------------------------------------------------------------------------------'
                Select Case strMonthlyPackage
                    '----------------------------------------------------------------------------------'
                    'Case 1 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "d1451d4f-714e-4961-ab4e-d4573b80ef70"
                        strSubject = "BraveTra 1-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 1-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 1-month from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 3 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "24e7c07d-6a94-4441-8852-d9da8fe5bf6a"
                        strSubject = "BraveTra 3-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 3-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 3-months from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 6 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "fb396abf-b4f1-4b4b-910a-1686af375df7"
                        strSubject = "BraveTra 6-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 6-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 6-months from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 12 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "fbb4c84d-98e1-4342-a836-8f88e7df8078"
                        strSubject = "BraveTra 12-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 12-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 12-months from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 24 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "e8da3cf9-8371-4869-b1fd-a202c9328667"
                        strSubject = "BraveTra 24-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 24-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 24-months from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                    '----------------------------------------------------------------------------------'
                    'Case 60 Month Package
                    '----------------------------------------------------------------------------------'
                    Case Is = "f0056d27-f76d-4269-903d-bf2a83f6d62c"
                        strSubject = "BraveTra 60-month Package Activated!- www.webportal.example"

                        strBody = strBody & "<strong>Hi " & WebUtility.HtmlEncode(objEmployee.FullName) & ",</strong><br/>"
                        strBody = strBody & "Welcome to your BraveTra 60-month Package In-House Service Account! <br/>"
                        strBody = strBody & "Your account is fully operational for 60-months from the date of this email, and will end on " & objEmployee.Account().ExpiryDate.ToLongDateString() & " for " & objEmployee.Account().NumberOfUser & " number of users. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>LOGON DETAILS</strong>   <br/>"
                        strBody = strBody & "Go to www.webportal.example/app/Login.aspx  and enter the following details in Login & Password fields: <br/>"
                        strBody = strBody & "Email Address = " & WebUtility.HtmlEncode(objEmployee.EmailAddress) & "<br/>"
                        strBody = strBody & "Password = " & WebUtility.HtmlEncode(objEncryptionPassword.PerformDecryption(objEmployee.Password)) & "<br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>GETTING STARTED</strong> <br/>"
                        strBody = strBody & "To help you get started, please refer to the Help at Top Menu Bar when you login into application. Follow step-by-step instructions on how to set up Today Timehsheet for your business. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>NEED MORE HELP?</strong>  <br/>"
                        strBody = strBody & "Your BraveTra Hosted Service Account is fully supported by the BraveTra Support Centre. If you need any assistance you can:  <br/>"
                        strBody = strBody & "•" & vbTab & "Email: support@webportal.example  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>PURCHASING BRAVETRA</strong> <br/>"
                        strBody = strBody & "BraveTra is available as: <br/>"
                        strBody = strBody & "•" & vbTab & "A fully-hosted timesheet solution offered on a low cost monthly subscription.  <br/>"
                        strBody = strBody & "(from USD$ 8/- per month per user for a Standard Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A downloadable licensed package that you deploy In-House.  <br/>"
                        strBody = strBody & "(from USD$ 150/- per month for unlimited-users as Enterprise Package)  <br/>"
                        strBody = strBody & "•" & vbTab & "A tailored custom solution for clients who have specific timesheet requirements.  <br/>"
                        strBody = strBody & "(contact sales@webportal.example  for a quote)  <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "For further information on pricing options and plans view our complete pricing online. <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "Best regards, <br/>"

                        strBody = strBody & " <br/>"
                        strBody = strBody & "<strong>BraveTra Sales</strong> <br/>"
                        strBody = strBody & "Email:      sales@webportal.example <br/>"
                        strBody = strBody & "Phone:       <br/>"

                End Select

            End If


            Dim strEmailFrom As String = "postmaster@webportal.example"
            Dim strEmailTo As String = objEmployee.EmailAddress

            Dim objMailMessage As New MailMessage(New MailAddress(strEmailFrom.Trim()), New MailAddress(strEmailTo))
            objMailMessage.BodyEncoding = System.Text.Encoding.UTF8
            objMailMessage.Subject = strSubject
            objMailMessage.Body = strBody
            objMailMessage.Priority = MailPriority.Normal
            objMailMessage.IsBodyHtml = True

            Dim client As New SmtpClient

            Dim SMTP_UserAuthentication As New NetworkCredential("postmaster@webportal.example", "SMTP_PASSWORD")
            client.Host = "mail.webportal.example"
            client.UseDefaultCredentials = False
            client.Credentials = SMTP_UserAuthentication

            Try
                client.Send(objMailMessage)
            Finally
                objMailMessage.Dispose()
                client.Dispose()
            End Try

        End If

    End Sub

#End Region

#End Region

#Region "Methods to Delete data"

#End Region

#End Region

End Class
