' Gathers, in a MustInherit class whose members are all constants, nested types and Shared
' functions, the fixed identifiers the program compares against: culture names, Guid strings for
' data sources, statuses, roles, menus and setup choices, and numeric enums for menus, privileges
' and mail templates. The Shared functions fall into three groups. One reads the connection string
' from appSettings through System.Configuration. Others build SQL text for status and file-access
' lookups and hand it to BaseTable.Search or Files.GetFiles. The rest do hour and week arithmetic.
' ConvertHoursIntoDecimal and ConvertDecimalIntoHours map h.mm text to decimal hours and back, and
' GetStartDate and GetEndDate bound the same Monday-to-Sunday week.
Imports System.Configuration

Public MustInherit Class Utilities
    ''' <summary>
    ''' Culture names in the language-region form that CultureInfo accepts, kept as plain strings.
    ''' </summary>
    Public Const Language_Culture_Russian As String = "ru-RU"
    Public Const Language_Culture_English As String = "en-US"
    Public Const InterfaceLanguage_US_ENG As String = "afae9d5c-3c05-4a20-8ea1-5b7abc2530cd"


    ' File Exchange Projects Module

    Public Const msproject_data_source_project As String = "45724f01-a4b0-41a9-920e-b3e848646b0a"

    Public Const iif_data_source_clients As String = "e07f3468-de4e-402f-b343-47caf1a47511"
    Public Const iif_data_source_employees As String = "76bd1778-afa8-4692-a4ae-7ab072b8722f"
    Public Const iif_data_source_timeentry As String = "796666b7-9345-4d58-a599-e171bba25233"

    Public Const csv_data_source_timeentry As String = "96e84c0f-4210-4aa1-a193-248abec70218"
    Public Const csv_data_source_expenseentry As String = "20ff95c8-12e1-452b-9d39-1e605aacc76e"
    Public Const csv_data_source_timeoffrequests As String = "a29d6d19-669b-4b27-9b91-c53de38f9373"
    Public Const csv_data_source_timeoff As String = "ca8cc959-281e-4c12-b63f-2c926b79d9fa"
    Public Const csv_data_source_tasksteam As String = "2fb63822-4961-4c93-8f8d-389a35a33ca4"
    Public Const csv_data_source_projectstasks As String = "adc1c750-b225-490c-888d-1517c31d6527"
    Public Const csv_data_source_projectsroles As String = "614b61b4-c68a-400d-b969-98902b708f22"
    Public Const csv_data_source_projectsteam As String = "4c7610d2-0c6e-4dd9-b232-48c565f03a1a"
    Public Const csv_data_source_employee As String = "9c72ca57-a23b-4674-a72f-987730814314"
    Public Const csv_data_source_department As String = "e86f82ea-072d-4138-a16c-0ecf784c891f"
    Public Const csv_data_source_client As String = "8d3da8bd-6e94-4c8b-8e3e-fe223bdb416e"
    Public Const csv_data_source_project As String = "8059252f-f700-4a0e-90c1-1542a1ff95d0"

    ''' <summary>
    ''' Three file-format ids, one each for MS Project, CSV and IIF files; the data-source ids above
    ''' are separate values from these.
    ''' </summary>
    Public Const file_type_msproject As String = "170ab591-ab34-4e56-b445-cd4ac47230a2"
    Public Const file_type_csv As String = "92ee277e-7818-42e3-8590-9443f3fdfffd"
    Public Const file_type_iif As String = "35eee98e-4a3f-4a3b-a839-b71fbd596868"

    ''' <summary>
    ''' time_entry_mode_periodview holds the same value as timeentrymode_period and
    ''' timeentrymodeid_preiodview further down, so all three names resolve to one id and have to
    ''' change together.
    ''' </summary>
    Public Const time_entry_mode_dayview As String = "4628ff99-5937-4cb4-82ed-ffdca5168659"
    Public Const time_entry_mode_periodview As String = "79a310f4-d604-49d2-b583-0dd6aa5b33ba"

    ''' <summary>
    ''' Unlike the Guid ids around them, these two hold lowercase words, so they match a status name
    ''' rather than a status id.
    ''' </summary>
    Public Const status_submitted_name As String = "submitted"
    Public Const status_approved_name As String = "approved"



    ' Tasks Table Sort By
    Public Const tasksortby_taskid As String = "44f734c1-ba23-4245-8426-877499fc5e1a"
    Public Const tasksortby_deadline As String = "65bfd8e0-9621-43b6-9ef3-f49ff1b82f23"

    'EmployeeRate
    Public Const employee_own_billing_rate As String = "1bd4d872-a712-4508-8c93-ed7ebc71c2b2"

    ' Project Billing Rate Type 
    Public Const project_employee_billing_rate As String = "277647d0-0823-4b9b-a0c7-670fb9d9b1fd"
    Public Const project_task_biling_rate As String = "7c9c8914-9704-4bdc-80e7-f3d1aa160adf"
    ''' <summary>
    ''' project_roles_billing_rate has the same value as billingratetype_rolewise below, and
    ''' project_employee_billing_rate the same as billingratetype_projectemployee; each pair names
    ''' one id, so edit both names at once.
    ''' </summary>
    Public Const project_roles_billing_rate As String = "bbf896c5-ba2d-433b-9954-d3a6bae7eab1"
    Public Const project_billing_rate_fixed_bid As String = "bd7fa027-e6f3-48bf-ae99-36213d5d2759"
    Public Const project_billing_rate_per_hour As String = "fd5d392a-600b-45f1-8570-3f644d040ae9"

    ' Reports Page Size
    Public Const pagesize_20 As String = "f7a23380-6ed2-408c-afa2-d4cbfb060c10"

    ' Invoice Setup
    Public Const invoicesetup_billingtype As String = "04ee5cb6-86e3-4619-ad37-06ce13ab2724"


    ' Project Task Sort By
    Public Const sorttask_id As String = "44f734c1-ba23-4245-8426-877499fc5e1a"


    ' Time off enty Type
    Public Const timeofftype_employee As String = "c786cadc-3cd6-4cc1-a7eb-e071d1e99dfe"

    'Timeentry mode
    Public Const timeentrymode_period As String = "79a310f4-d604-49d2-b583-0dd6aa5b33ba"


    'Email Templates; notifications
    Public Const email_serverinfo As String = "ffb04aa6-be1b-4ab4-a320-a3ea2cb43566"
    Public Const email_notification_attachment As String = "803d60d7-5d38-477b-81c8-03a62a5de6bc"
    Public Const timesheet_rejected_notification As String = "33bbcb8f-6c93-483c-8cff-066090fc428e"
    Public Const task_update_notification As String = "d312c854-1afb-4cab-b3a7-095b07f3a111"
    Public Const employee_add_notification As String = "d4ed65ec-15d3-49b8-89a3-0afd6542543c"
    Public Const instant_timeoff_approval_pending_notification As String = "85cd9c99-b0f7-490d-90c3-18723c5420a3"
    Public Const instant_expense_approval_pending_notification As String = "a6ad8123-3b39-4fa7-a7cd-1a94045e5c0e"
    Public Const expense_entry_rejected_notification As String = "089090fd-029f-4120-bda0-1e668a459e7f"
    Public Const timeoff_approved_notification As String = "fed571c2-2c4a-41d3-9667-1f1868736d65"
    Public Const expense_entry_rejected_notification_to_approver_client_employee As String = "935c52ed-d22b-46c9-8e46-22b80bf35607"
    Public Const expense_entry_approved_notification_to_approver As String = "8aabf837-6bf7-429e-ad3f-279e16a961ea"
    Public Const expense_entry_approved_notification As String = "42b762c3-5b55-407a-b7ae-2aeede3a56b4"
    Public Const timesheet_rejected_notification_to_approver_client_employee As String = "21fa5b77-a4f8-4d9a-9173-2c7aae45a942"
    Public Const timesheetoverduenotificationtoemployeemanager As String = "eb4e015f-5ef3-469b-b72f-2f057cb7f24f"
    Public Const task_add_notification As String = "68da25e7-d620-4086-abca-5353bbf02fe2"
    Public Const timesheet_approved_notification As String = "114d026d-1f9c-4d4c-bc21-6cd7e4cea73e"
    Public Const forgotpassword_notification As String = "d8b38fc6-bc7e-45c6-b130-6f1ac43ff673"
    Public Const dailytimeentrynotificationtoemployeemanager As String = "76b5dfe2-0806-4ef2-8b2d-7be24902b301"
    Public Const timesheetoverduenotificationtoadministrator As String = "a2f924e9-838a-4d89-ae9d-8abe3ef27536"
    Public Const dailyexpenseapprovalpendingnotification As String = "b45e4fbb-4cf0-4d63-a56a-9891482b2c59"
    Public Const timesheetoverduenotificationtoteamlead As String = "9a601f01-bf00-4940-8159-9f747a52def0"
    Public Const dailytimeoffapprovalpendingnotification As String = "7e5d9fc6-fdad-4af1-ac43-aed40f3c6c38"
    Public Const timesheet_approved_notification_to_approver As String = "79ed6ca8-937e-4a30-88da-afcc0a565730"
    Public Const timesheet_due_notification As String = "31c4f856-b1cd-496b-bc45-b623f4b7ce19"
    Public Const dailytimeentrynotificationtoteamlead As String = "ff7ca74d-b438-4df6-87b4-be4567fe15f5"
    Public Const dailytimeentrynotificationtoemployee As String = "9197e6f1-b532-4db8-9306-c36af76b4c29"
    Public Const expense_entry_approved_notification_to_approver_client_employee As String = "79597968-19b4-4875-af4c-cfcef22e0b77"
    Public Const timeoff_rejected_notification As String = "8d7249ca-24a2-45f6-ae91-d81e1d0deb6c"
    Public Const timesheet_approved_notification_to_approver_client_employee As String = "24827ecb-c0ac-4bb8-a08c-d9dad4571460"
    Public Const timesheet_rejected_notification_to_approver As String = "a63533af-e763-4a5b-8f99-dfdf28ae37ff"
    Public Const timesheetoverduenotificationtoprojectmanager As String = "89249a1e-6458-43e2-ab84-e26005bca64e"
    Public Const timesheetoverduenotification As String = "bf9e0dec-4efe-4c52-8180-e34655e8ee8d"
    Public Const instant_timesheet_approval_pending_notification As String = "f3871613-d40c-408c-bae1-e702b7c46b04"
    Public Const dailytimesheetapprovalpendingnotification As String = "643358b9-36f1-4643-adc9-e7cb68cd7c5b"
    Public Const dailytimeentrynotificationtoprojectmanager As String = "79c9ed4b-9dde-495a-9b43-ebf9159890eb"
    Public Const expense_entry_rejected_notification_to_rejector As String = "604661ca-c0b8-404d-bbd8-f98c99e53243"
    Public Const dailytimeentrynotificationtoadministrator As String = "bb27fa2c-f2df-450f-af3f-f9c1c7162f40"
    ' client
    Public Const instant_timesheet_approval_pending_notification_client As String = "b3755db5-f582-45b1-85a4-1c030fe1e0cc"
    Public Const instant_expense_approval_pending_notification_client As String = "bc17c438-c583-49f1-b384-3254f9d918b4"

    'Reset at
    Public Const resetat_everymonth As String = "ed4a672c-244e-4166-baeb-0d712c5a5b9c"
    Public Const resetat_everyyear As String = "53fa8a80-06cf-472b-963f-570f85d40cb9"
    Public Const resetat_never As String = "42b6566f-1545-4ed3-9be2-c9078d54b097"

    ' Absence Type
    Public Const absencetype_present As String = "63beb4c0-89db-4ca2-a94d-a52a7f010c06"
    Public Const absencetype_absent As String = "cb0fb1d8-6f7d-4cfe-9f2b-967c53aa7412"
    Public Const absencetype_holiday As String = "258d3324-ce87-4830-9e9c-9466ad31f544"
    Public Const absencetype_other As String = "b4ab0ea3-f092-48af-8960-e652d8ca43f4"

    'Time off period 
    Public Const ustime As String = "21d894b2-599c-4ed3-8492-3b4398042894"

    ' Guid DBNull Value
    Public Const guid_dbnull As String = "00000000-0000-0000-0000-000000000000"

    ' Database Date start value
    Public Const dateabase_default_date As DateTime = #1/1/1900#


    ' Object Type - Table List Name
    Public Const object_type_employee As Byte = 1
    ''' <summary>
    ''' Unlike most identifiers here these are Byte codes: 1 for employees and 2 for client
    ''' employees.
    ''' </summary>
    Public Const object_type_client_employee As Byte = 2

    Public Const PROJECT_CLIENT As String = "Client"
    Public Const PROJECT_PROJECT As String = "Project"

    Public Const TIMESHEET_STATUS As String = "Timesheet Status"

    Public Const EXPENSE_EXPENSE As String = "Expense"
    Public Const EXPENSE_STATUS As String = "Expense Status"

    Public Const APPROVAL_EXPENSE As String = "Approval"
    Public Const APPROVAL_HISTORY As String = "Approval History"

#Region "Status"
    'Status
    Public Const status_employee As String = "210803d5-45db-4c64-923e-91d9d3721b86"
    Public Const status_project As String = "ad704304-b4be-4d04-a351-2bf0da6c57c7"
    ''' <summary>
    ''' status_application is the status-type id that GetStatus adds to its filter when
    ''' bReturnEnablesEM is True.
    ''' </summary>
    Public Const status_application As String = "455d1e86-f6cc-4b73-a199-52c236abcdbb"
    Public Const status_task As String = "5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef"

    Public Const status_workflow As String = "3f14fbfe-3c8d-4ee1-8edb-f2397adf9aff"


    'invoice Status
    Public Const status_billing_paid As String = "11111111-1111-1111-1111-111111111111"
    Public Const status_billing_unpaid As String = "22222222-2222-2222-2222-222222222222"

    ' Status workflow
    Public Const status_workflow_submitted As String = "12ad7f06-0ccb-4bc8-a315-5bc17d49ffe5"
    Public Const status_workflow_rejected As String = "8acad98c-b189-40fc-9448-625495d14b75"
    ''' <summary>
    ''' The four workflow states are Guid ids, separate from the status_submitted_name and
    ''' status_approved_name words above, so matching by id and matching by name use different
    ''' constants.
    ''' </summary>
    Public Const status_workflow_approved As String = "0ba5f387-f6cd-4075-8aa9-6b0c9cc75d36"
    Public Const status_workflow_not_submitted As String = "35dcbd01-8b93-4cfa-9039-8d38370c869a"

    ' Status Task
    Public Const status_task_completed As String = "d70c0e6a-4b8e-49ea-8ecf-f33a5056a559"
    ''' <summary>
    ''' status_task_started is repeated as taskstatus_started further down; both names hold one id.
    ''' </summary>
    Public Const status_task_started As String = "cdbaef2c-88c1-4690-b4ea-4188ddddca29"
    Public Const status_task_inprogress As String = "fa03202d-8f8c-46c4-8d18-50e182a50917"
    Public Const status_task_onhold As String = "21e2a5d1-7ac8-4f28-adc2-e34478323f33"


    ''' <summary>
    ''' status_type_task and status_type_project repeat the values of status_task and status_project
    ''' above, so a status type may be read under either name; change each pair together.
    ''' </summary>
    Public Const status_type_task As String = "5cf13ca8-4a68-4f29-a8e2-00f27d1f72ef"
    Public Const status_type_project As String = "ad704304-b4be-4d04-a351-2bf0da6c57c7"

    Public Const billingratetype_rolewise As String = "bbf896c5-ba2d-433b-9954-d3a6bae7eab1"
    Public Const billingratetype_projectemployee As String = "277647d0-0823-4b9b-a0c7-670fb9d9b1fd"
    ' Status Project
    Public Const status_project_onhold As String = "e54e8af7-4154-4ce3-8544-159d15a4e011"
    ''' <summary>
    ''' status_project_started is repeated as projectstatus_started further down; both names hold
    ''' one id.
    ''' </summary>
    Public Const status_project_started As String = "9f1e3063-104b-4e53-b868-5f14445df439"
    Public Const status_project_cancelled As String = "5594cc01-e070-4458-b7bb-60935a118289"
    Public Const status_project_inprogres As String = "95eaf637-5307-4d13-85b0-a0ce1cb3975d"
    Public Const status_project_completed As String = "ccbf1238-d5e8-4ba5-a709-e554c8ff19af"

#End Region



    ' Product Bussiness Types
    Public Const product_hosted_standard As String = "hosted - standard"
    Public Const product_hosted_enterprise As String = "hosted - enterprise"
    Public Const product_inhouse_standard As String = "in-house - standard"
    Public Const product_inhouse_enterprise As String = "in-house - enterprise"
    Public Const product_activation As String = "activation"
    Public Const product_sourcecode As String = "source code"

    ' License
    Public Const license_encription As String = "LICENSE_ENCRYPTION_KEY_PLACEHOLDER"
    ''' <summary>
    ''' These keys are written with braces around the Guid text, unlike the bare ids elsewhere in
    ''' the class, so a string comparison with a brace-less Guid string does not match.
    ''' </summary>
    Public Const license_standard_key As String = "{669cd275-ce18-4d6c-8b81-66ef5f4a28dc}"
    Public Const license_enterprise_key As String = "{2b858700-4f90-4528-857c-6623757b382d}"
    Public Const license_activation_key As String = "{18565886-9452-4b1c-867a-87740c9c2ce4}"


    Public Const enable As String = "ac0122d5-3eb2-4d37-adc4-ec6210805968"
    Public Const disable As String = "c641060a-18cc-4b9d-8ff5-c4a602d22477"
    Public Const delete As String = "30c0ecbb-ef4c-405f-96c1-e18f5be92439"

    'Menu 
    Public Const menu_administration As String = "b4bd36ad-78d6-4efb-a97b-3130a279136e"
    Public Const menu_management As String = "f07577ad-5e6d-49cc-a2e8-c4545860786f"
    Public Const menu_report As String = "0b24c10a-5beb-4e67-b2af-53fbadfcbb0c"
    Public Const menu_mywork As String = "318b650a-47c3-4b39-9c6d-0bc758f25a3b"

    ' Country
    Public Const country_usa As String = "6a9e498e-0168-455e-9750-28063d5dc2b4"

    'Role
    Public Const role_administrator As String = "afd634e4-7d2e-4ed2-b74b-e15bb2f4e845"
    Public Const role_client_employee As String = "aaa2552d-ac40-45a1-be0c-0a4afec8ceda"
    Public Const role_application_administrator As String = "40660cae-ea8f-420c-966f-eb0d1eb4a023"
    Public Const role_employee As String = "5159c39b-159f-458e-9ea2-e8eb529a728f"
    Public Const role_manager As String = "3134980e-432f-4fda-a0b3-8a4196c02d0f"

    'permission
    Public Const permission_delete As String = "3a79aae7-a2a2-47fc-9280-0e78de992ce5"
    Public Const permission_search As String = "a75941db-11f5-49a2-93e6-4916781d5396"
    Public Const permission_showreports As String = "e972a50e-cf05-4bf3-b0ce-76ba104715a9"
    Public Const permission_editupdate As String = "c5d85169-1204-416d-a73a-b84d47a47d56"
    Public Const permission_drilldown As String = "fb934714-89ac-4a07-a445-cb91dfc80786"
    Public Const permission_verifyauthentication As String = "6df1050d-7090-4a39-826c-df7c25ca3598"
    Public Const permission_addsave As String = "3ed72b11-e095-480f-9b1b-e998a20fde00"

    Public Const admin_dashboard As String = "dashboard"
    'Expense And Time Off 
    ' Approval type

    Public Const approval_specific_employee As String = "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3"
    ''' <summary>
    ''' approval_specific_employee, just above, has the same value as approvaltype_admin and
    ''' approvaltype_specificemployee further down, so all three names resolve to one id.
    ''' </summary>
    Public Const approval_specific_client_employee As String = "2fc7a72f-3c2e-4839-94b4-a9852bbbe776"
    Public Const approval_project_manager As String = "85d172c0-6afc-4f13-bae7-740c6be51f18"
    Public Const approval_employee_manager As String = "b626ac64-a426-47b6-b119-b73d3a57c36d"
    Public Const approval_team_lead As String = "dd9fd79c-52dc-4ac3-bfaf-c75eaf9d97e8"

    'CURRENCY  
    Public Const currency_usa_dollar As String = "5b5e4c3c-1a9a-4548-8fc9-4c6e31cb935a"

    ' WeekDay
    Public Const weekday_sunday As String = "9c4fb23f-1d80-40be-ba4b-0a6875f0e194"
    Public Const weekday_wednesday As String = "7e3574d5-58ca-4bc8-bd76-2a34f01b97cf"
    ''' <summary>
    ''' startweekday further down holds this same Monday id, which is also the weekday GetStartDate
    ''' returns.
    ''' </summary>
    Public Const weekday_monday As String = "58d58796-91ba-4506-acf0-491a3f1e8818"
    Public Const weekday_saturday As String = "276ffcc1-8446-48d3-a8cb-9d4c061bfa11"
    Public Const weekday_tuesday As String = "804d2366-7fa4-4b1e-936f-a94d99ed35bd"
    Public Const weekday_thursday As String = "8462fa2a-34f3-49a8-a43f-db382cbb5965"
    Public Const weekday_friday As String = "aad6fe0f-8261-4678-b75f-e7c7957f1974"


    'Menu
    Public Const menu_mywork_my_task As String = "3ed72067-97b7-442e-91e6-0e8b51b0fd43"
    Public Const menu_mywork_my_timesheet As String = "2ea342c9-0d6f-40c8-ac7e-7f2ef8c47cc6"
    Public Const menu_mywork_expense_approval As String = "c9359a71-8008-4000-aa28-9a76d766cbd2"
    Public Const menu_mywork_timeoff_approval As String = "820a68e3-c484-4f2c-bab9-aa7c21a08d16"
    Public Const menu_mywork_timesheet_approval As String = "930dd0c8-5ffa-4a46-b205-8ffd81455a10"
    Public Const menu_mywork_manage_approval As String = "c3d4c6eb-9b29-4a01-ab57-a5ff9091eaa1"
    Public Const menu_mywork_my_timeoff As String = "c5e5e97d-66fe-48c0-bafe-a91747a8ba4e"
    Public Const menu_mywork_my_expense_sheet As String = "132e2cb6-2eb9-4ce8-8698-afbdc48543d2"
    Public Const menu_mywork_my_project As String = "d721655e-8e9e-4c81-83e3-c60cc46de0c7"


    Public Const status_billed_billed As String = "f99788a1-9a76-426c-a2fb-23c5ef06a5b4"
    Public Const status_billed_notbilled As String = "cbdea8e1-1422-4ef3-9cf4-2d53ec81b626"

    Public Const status_bill_billable As String = "3778472a-eda3-4186-a317-85e5fa5d5287"
    Public Const status_bill_nonbillable As String = "f0d99ac7-c1ee-4a0c-9a83-e4abb01ae4e5"

    Public Const status_report_consolidated As String = "10a53643-e0b3-49fb-916d-228ab230731b"
    Public Const status_report_detailed As String = "f3264e55-1ffd-48c0-9552-0306bf8eb005"

    ' expense setup
    Public Const status_billing_reimbursement As String = "7918453b-30ee-4664-92c6-236a9695f5fa"
    Public Const status_billing_nonreimbursement As String = "278c940c-6175-4aa8-a1f4-4a9c49fd886a"

    Public Const application_type_free As String = "bfbb4df6-eda2-4c10-9fc3-49e408e12567"
    Public Const startweekday As String = "58d58796-91ba-4506-acf0-491a3f1e8818"
    Public Const earnedperiodnever As String = "a98755fe-331f-4d5a-a687-ddda44619aa6"

    Public Const billingcategoryemployee As String = "71e68d9a-ea6a-4804-b2b2-173e48414c45"
    Public Const billingcategoryprojectclient As String = "3f28c80e-37ea-441e-996b-08381a985617"

    ''' <summary>
    ''' These package ids share no value with package_trail_download, package_standard_download and
    ''' package_enterprise_download below, so each of the six names a separate package.
    ''' </summary>
    Public Const packagetrail As String = "334cc5cb-9a2e-4e37-8fd9-3611967fb94a"
    Public Const packagestandard As String = "1671513e-b01c-4343-8c16-94a2dc1395c4"
    Public Const packageenterprise As String = "68ac48eb-bc37-4371-8c8c-e20c62128704"

    ' TIMESHEET PERIOD TYPE

    Public Const timesheetperiodtype_biweekly As String = "2c175bd5-b6f2-4a28-b1f4-07fbf1c9c3bd"
    Public Const timesheetperiodtype_daily As String = "e0877e89-4d5e-4363-aa48-1127c53b9057"
    Public Const timesheetperiodtype_monthly As String = "227c2f62-03e8-419b-9a04-1313d6db10ec"
    Public Const timesheetperiodtype_semimonthly As String = "55157728-4fc5-4f37-8e6d-72818d2e445a"
    Public Const timesheetperiodtype_weekly As String = "08098381-335f-4a03-b224-e7a19e1d6aa0"

    ' Tax Code
    Public Const taxcode_gst As String = "40db6a71-f7e6-4f1b-b23c-71f34d955fff"
    Public Const taxcode_airporttax As String = "883b9fb1-1eac-4b5d-b68f-c2b7db19857a"


    'Expense Type
    Public Const expensetype_autorental As String = "28037551-c262-4ea9-b51c-0a122803d763"
    Public Const expensetype_airtravel As String = "213af15d-3f4c-463a-856d-5e8b63895104"
    Public Const expensetype_entertainment As String = "a71096fd-5819-4b4c-8c19-18abff0cb357"
    Public Const expensetype_food As String = "538851f3-bcee-4f71-8e68-2597cb9340f0"
    Public Const expensetype_toll As String = "bc545791-8617-4759-9daf-55497057b818"
    Public Const expensetype_hotel As String = "c61a3bba-d5ad-45a5-bb77-ad2921ce422f"
    Public Const expensetype_gas As String = "993e332e-1197-4eaa-9783-a3b60152e299"
    Public Const expensetype_others As String = "b2822319-165b-431b-9f3d-a98357190f5f"
    Public Const expensetype_supplies As String = "0a38d018-bfb2-4410-a61c-fdaa5358e4b0"
    Public Const expensetype_parking As String = "98411572-d9ba-41f2-9a82-afaaa140369c"
    Public Const expensetype_telephone As String = "6f51b1dd-a615-4602-8d65-ba690d00531a"
    Public Const expensetype_taxi As String = "5cfc480e-d734-4ada-b8c2-d2060df59e2f"
    Public Const expensetype_carmileage As String = "730628ae-cc42-41a0-a789-dc4d79c9eaf4"

    'Approval Type

    Public Const approvaltype_admin As String = "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3"


    Public Const showadditionalprojectinformationtypeintimesheetid_none As String = "3bab0849-d979-48d4-adf8-57cb7a6e725a"
    Public Const showadditionaltaskinformationtypeintimesheetid_none As String = "c70d5f62-abd9-4846-abbe-fe9423ed329a"
    Public Const showcostcenterintimesheetbyid_account As String = "dfc411ad-d667-4460-a251-4133c1acc260"
    Public Const sorttimesheetbyid_default As String = "6d290ad7-de42-40d9-b359-c6ad2d6525f5"
    Public Const timeentryclockformatid_hhmm As String = "44005edc-a909-42e1-b463-1e982e0d818f"
    Public Const timeentryhoursformatid_time As String = "1dc040f6-6398-4640-b06c-c90c698337dc"
    Public Const timeentrymodeid_preiodview As String = "79a310f4-d604-49d2-b583-0dd6aa5b33ba"

    'app setup
    Public Const approvaltype_specificemployee As String = "9d0d9ba4-a49d-4c53-89a9-d3df4137a3d3"
    Public Const recipienttype_clientemployee As String = "d9a37912-284f-4efb-bd12-51e8fedd7190"
    Public Const recipienttype_employee As String = "fdfc3c2d-4923-4502-91c4-e0a70b78ffae"

    'project task

    Public Const tasktype_default As String = "d015a782-f6ef-47a8-af9e-efbf27258002"
    Public Const projectstatus_started As String = "9f1e3063-104b-4e53-b868-5f14445df439"
    Public Const taskstatus_started As String = "cdbaef2c-88c1-4690-b4ea-4188ddddca29"
    'navigation menu
    Public Const menuitem_timesheetsetup_projectrole As String = "8d245e7f-c0f8-4d94-af2a-e97892f97567"
    Public Const menuitem_timesheetsetup_timesheetperiodtype As String = "7bb6859d-df09-4c93-85cb-011192247f0d"
    Public Const menuitem_timesheetsetup_workingtype As String = "c02d40c6-0e0c-4ff1-b1bd-33a441322f9a"
    Public Const menuitem_timesheetsetup_workingdaytype As String = "ea28c714-58b3-4503-9210-2871d815abd2"
    Public Const menuitem_timesheetsetup_holidaytype As String = "5169188b-bea5-4f67-a87a-28ad84c321bf"
    Public Const menuitem_timesheetsetup_costcenter As String = "e6725d9a-7d2d-4539-919d-7204da274667"
    Public Const menuitem_timesheetsetup_approval As String = "6ea21979-3b4b-4435-b337-d8314d663266"
    Public Const menuitem_timesheetsetup_absencetype As String = "e306399d-dffd-49b9-b980-e525524747ba"

    ''' <summary>
    ''' menuitem_organizationsetup_projectrole has the same value as
    ''' menuitem_timesheetsetup_projectrole, so the project-role item is one id reachable from both
    ''' menu groups.
    ''' </summary>
    Public Const menuitem_organizationsetup_projectrole As String = "8d245e7f-c0f8-4d94-af2a-e97892f97567"
    Public Const menuitem_organizationsetup_department As String = "08cb497f-ea28-474e-8f77-59646a8c214b"
    Public Const menuitem_organizationsetup_location As String = "26fb7610-bde3-4826-b9d4-599142c78e0e"
    Public Const menuitem_organizationsetup_employeetype As String = "3dced705-82e0-46b4-bbd3-5a1422c24fbd"
    Public Const menuitem_organizationsetup_clientemployee As String = "e04186dd-c403-402b-9af3-03c5178d6d22"

    Public Const menuitem_timeoffsetup_timeoffpolicy As String = "8f765830-4bf8-4d47-939f-e030471af7c4"
    Public Const menuitem_timeoffsetup_timeofftype As String = "3cd778f9-a582-4db9-8438-703c04e798f5"

    Public Const menuitem_expensesetup_paymentmethod As String = "2db449a4-3889-4e93-bec6-d0b309158d95"
    Public Const menuitem_expensesetup_expense As String = "4018dbbe-38be-4b03-9aaa-7a01d62ae23b"
    Public Const menuitem_expensesetup_expensetype As String = "71724df4-63d6-48a9-bdc0-a1528a1ed84e"

    Public Const menuitem_currencyandtax_taxzone As String = "fcd1906b-4b77-4ef4-9da8-32f6573689e3"
    Public Const menuitem_currencyandtax_currencyexchangerate As String = "feb4f477-219d-48cc-95a7-bc518bac851f"
    Public Const menuitem_currencyandtax_taxcode As String = "8cde3317-cbfa-4cdf-8284-c298906874db"
    Public Const menuitem_currencyandtax_currency As String = "75e1fc34-b0cb-45c5-af24-e09448154db2"


    Public Const menuitem_billingsetup_billingtype As String = "c88e81d1-edb0-489a-9f51-f92b76ecdfa6"

    Public Const menuitem_applicationsetup_menugroup As String = "84dab4f5-2988-43bc-91df-d37c1c885afd"
    Public Const menuitem_applicationsetup_feature As String = "4ba94120-f858-43b4-9bb8-e15d705c17df"
    Public Const menuitem_applicationsetup_status As String = "c402ac4e-904c-46e3-9209-b2c02d094d01"
    Public Const menuitem_applicationsetup_role As String = "845751f3-f91a-49bf-878d-0c6ab54a8366"
    Public Const menuitem_applicationsetup_preference As String = "a09d1c34-7265-4622-9a77-167847448c9e"
    Public Const menuitem_applicationsetup_account As String = "1a4e99b3-1240-407b-8d33-c22db0d9ed90"
    Public Const menuitem_applicationsetup_resetemployeepassword As String = "9338a034-7f1f-4d10-a829-81e4c47f1a16"
    Public Const menuitem_applicationsetup_resetclientpassword As String = "2e0c09e1-1073-477d-b1ae-644291422d43"
    ''' <summary>
    ''' importexport and importexports differ only by a final s, yet they hold different ids, so
    ''' check which name a caller needs.
    ''' </summary>
    Public Const menuitem_applicationsetup_importexport As String = "3a769533-e639-4682-aea2-4836632d0ac8"
    Public Const menuitem_applicationsetup_importexports As String = "7421c6e4-3a44-43a9-931d-52386058c80f"

    Public Const menuitem_projecttasksetup_projecttype As String = "c05a71da-83a1-4e65-8cc3-7e8f215c67d0"
    Public Const menuitem_projecttasksetup_tasktype As String = "6a66b941-9249-4d66-947e-8d4035b50f43"
    Public Const menuitem_projecttasksetup_priority As String = "226d50d9-e67f-4de4-8a73-e33675b8afa2"

    Public Const menuitem_emailsetup_emailserverinfo As String = "24a19e10-3768-43e2-bf6f-adfc9ca2e565"
    Public Const menuitem_emailsetup_emailtag As String = "1d70f988-df57-4acc-b551-762b759ec38e"
    Public Const menuitem_emailsetup_emailnotification As String = "78061777-900a-4d69-96b5-5d7319331c6a"

    '========monthly package price====================

    Public Const monthly_package_6_months As String = "fb396abf-b4f1-4b4b-910a-1686af375df7"
    Public Const monthly_package_12_months As String = "fbb4c84d-98e1-4342-a836-8f88e7df8078"
    Public Const monthly_package_24_months As String = "e8da3cf9-8371-4869-b1fd-a202c9328667"
    Public Const monthly_package_60_months As String = "f0056d27-f76d-4269-903d-bf2a83f6d62c"
    Public Const monthly_package_1_months As String = "d1451d4f-714e-4961-ab4e-d4573b80ef70"
    Public Const monthly_package_3_months As String = "24e7c07d-6a94-4441-8852-d9da8fe5bf6a"

    Public Const accounttype_online As String = "6c4255f1-91c1-46b0-b0f9-dd183e6426bb"
    Public Const accounttype_download As String = "a1b12e00-02a0-41ad-a751-6f7d1bef48a8"

    Public Const package_trail_download As String = "01e99464-a19a-4278-8eb9-3b01a0bf5932"
    Public Const package_standard_download As String = "a8007e3f-8fea-40cf-9a53-53f1b35398ba"
    Public Const package_enterprise_download As String = "bf4242d8-2aac-48ca-9a1a-0f93cf274059"

#Region "Get Connection String"

    ''' <summary>
    ''' Reads the connString key from the appSettings section through
    ''' ConfigurationSettings.AppSettings. A missing key gives Nothing, which is passed on to the
    ''' caller rather than raising here.
    ''' </summary>
    Public Shared Function GetConnectionString() As String
        Return ConfigurationSettings.AppSettings("connString")
    End Function

#End Region


#Region "  Get StatusId Of the Application "

    ''' <summary>
    ''' Returns the first row GetStatus finds for the id, or a new, unfilled Status when the list is
    ''' empty, so callers get an object rather than Nothing. The Byte goes into GetStatus's String
    ''' parameter as its decimal digits, so 3 becomes "3". Because that text is never empty, the
    ''' StatusId filter is always added even though bReturnAll keeps its default True.
    ''' </summary>
    Public Shared Function GetStatusByStatusId(ByVal byStatusId As Byte) As Global.TTS.Status
        Dim objStatus As New Global.TTS.Status
        Dim alStatus As New ArrayList
        alStatus = GetStatus(byStatusId)
        If alStatus.Count > 0 Then
            ' DirectCast raises InvalidCastException if the first item is not a TTS.Status.
            objStatus = DirectCast(alStatus.Item(0), Global.TTS.Status)
        End If

        Return objStatus
    End Function

    ''' <summary>
    ''' Writes a date for a SQL text literal as ISO 8601 in the invariant culture, milliseconds
    ''' included, so the database reads it the same under any culture or language setting.
    ''' </summary>
    Friend Shared Function SqlDate(ByVal dtValue As Date) As String
        ' HH is the 24-hour clock and T is quoted as a literal, so a time of 2:30 PM with 5 ms is
        ' written as 14:30:00.005 after the date and the T.
        Return dtValue.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Writes a number for SQL text with a point as the decimal separator, under any culture.
    ''' </summary>
    Friend Shared Function SqlNumber(ByVal dcValue As Decimal) As String
        ' Decimal.ToString keeps the scale the value carries and adds no group separators, so
        ' 1.50D is written as "1.50" and 1234.5D as "1234.5".
        Return dcValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Builds a SELECT over tblStatus from up to three conditions joined with "and", then passes
    ''' the text and a new Status to BaseTable.Search and returns its list unchanged. With every
    ''' argument at its default there is no where clause and all rows are returned.
    ''' </summary>
    Public Shared Function GetStatus(Optional ByVal strStatusId As String = "", Optional ByVal bReturnAll As Boolean = True, Optional ByVal bReturnEnablesEM As Boolean = False, Optional ByVal strStatusType As String = "") As ArrayList
        Dim strSearchQuery As String = ""
        Dim strSearchCriteria As String = ""
        strSearchQuery = "Select * from tblStatus "
        ' Uses a non-short-circuit Or: a non-empty id, or bReturnAll set to False, adds the
        ' StatusId test, so False with an empty id compares StatusId with an empty literal.
        ' Doubling each single quote keeps the id inside its literal; for example, a'b is written
        ' as a''b.
        If Not bReturnAll Or strStatusId.Length > 0 Then
            strSearchCriteria = "StatusId = '" & Replace(strStatusId, "'", "''") & "'"
        End If

        If bReturnEnablesEM Then
            ' IIf puts " and " only between conditions, never in front of the first one. This
            ' condition drops names beginning with Del and keeps only rows of the
            ' status_application type.
            strSearchCriteria += IIf(strSearchCriteria = "", "", " and ") & "Name not like 'Del%' and StatusTypeId = '" & status_application & "'"
        End If

        If strStatusType <> "" Then
            ' When this test and bReturnEnablesEM both apply, two StatusTypeId tests are ANDed, so
            ' rows come back only if strStatusType equals status_application.
            strSearchCriteria += IIf(strSearchCriteria = "", "", " and ") & "StatusTypeId = '" & Replace(strStatusType, "'", "''") & "'"
        End If

        If strSearchCriteria <> "" Then
            ' The base text already ends in a space, so " where " leaves a double space, which SQL
            ' ignores.
            strSearchQuery += " where " & strSearchCriteria
        End If

        Return BaseTable.Search(strSearchQuery, New Global.TTS.Status)
    End Function

    ''' <summary>
    ''' A system administrator gets True without any lookup. Anyone else gets True only when
    ''' Files.GetFiles returns at least one entry for strFileName together with the two ids passed
    ''' in.
    ''' </summary>
    Public Shared Function IsFileAccess(ByVal strFileName As String, Optional ByVal strEmployeeId As String = "", Optional ByVal strClientEmployeeId As String = "", Optional ByVal bIsSystemAdministrator As Boolean = False) As Boolean
        If bIsSystemAdministrator Then
            Return True
        End If

        Dim objFiles As New Files
        Dim arFiles As New ArrayList
        ' bResult starts False, so an empty result from GetFiles denies access.
        Dim bResult = False

        arFiles = objFiles.GetFiles(0, "FileId", strFileName, strEmployeeId, strClientEmployeeId)

        If arFiles.Count > 0 Then
            If arFiles.Count > 0 Then
                bResult = True
            End If
        End If

        Return bResult
    End Function
#End Region

#Region " Convert Hours format into Decimal "

    ''' <summary>
    ''' Reads h.mm text, where the digits after the point are minutes, and returns decimal hours.
    ''' For "1.30", the parts are 1 and 30, and 30 * 100 / 60 / 100 is 0.5, giving 1.5. The minute
    ''' part is read as a whole number, so "1.3" is 1 hour 3 minutes, or 1.05, and ".45" with no
    ''' hour part gives 0.75.
    ''' </summary>
    Public Shared Function ConvertHoursIntoDecimal(ByVal strTime As String) As Decimal
        ConvertHoursIntoDecimal = 0
        Dim strHours As String()
        ' Empty text, and any text that CDbl reads as zero such as "0.00", returns 0 without
        ' splitting. Text that CDbl cannot read raises an exception, and Nothing fails at .Length.
        If strTime.Length > 0 AndAlso CDbl(strTime) <> 0 Then
            strHours = strTime.Split("."c)
            ' A trailing point, as in "2.", leaves an empty minute part and takes the whole-hours
            ' branch, giving 2.
            If strHours.Length > 1 AndAlso strHours(1).Length > 0 Then
                ConvertHoursIntoDecimal = If(strHours(0).Length > 0, CInt(strHours(0)), 0) + (CInt(strHours(1)) * 100) / 60 / 100
            Else
                ConvertHoursIntoDecimal = CInt(strHours(0))
            End If
        End If
        Return ConvertHoursIntoDecimal
    End Function

#End Region

#Region " Convert Decimal format into Hours "

    ''' <summary>
    ''' Reverses ConvertHoursIntoDecimal: the fraction of an hour times 60, divided by 100, becomes
    ''' a 0.mm value whose two digits after the separator are the minutes. For 1.5, 0.5 / 100 * 60
    ''' is 0.3, giving "1.30". For 1.25 it is 0.15, giving "1.15". For 1.333 it rounds to 0.2,
    ''' giving "1.20".
    ''' </summary>
    Public Shared Function ConvertDecimalIntoHours(ByVal dcTime As Decimal) As String
        ' Appending "0" makes a one-digit result such as "0.3" long enough for two minute digits,
        ' and Mid from position 3 skips the leading zero and the separator. With no fraction, "0"
        ' plus "0" is "00", Mid returns "" and PadRight fills in "00", so 2 becomes "2.00".
        Dim decMinTime As String = CStr(Math.Round((dcTime - Int(dcTime)) / 100 * 60, 2)) & "0"
        ' The point in the output is a literal, whatever decimal separator the current culture
        ' uses.
        Return CStr(Int(dcTime)) & "." & Mid(decMinTime, 3, 2).PadRight(2, "0"c)

    End Function

#End Region

#Region " Start Date of the Week with Date "

    ''' <summary>
    ''' Returns the Monday of the Monday-to-Sunday week that holds the date, keeping its time of
    ''' day. Sunday counts as the week's last day, so a Sunday goes back 6 days and a Wednesday goes
    ''' back 2. Every DayOfWeek value has a case, so the result is always set.
    ''' </summary>
    Public Shared Function GetStartDate(ByVal dtSelectedDate As DateTime) As DateTime

        Select Case dtSelectedDate.DayOfWeek
            Case DayOfWeek.Sunday
                GetStartDate = dtSelectedDate.AddDays(-6)

            Case DayOfWeek.Monday
                GetStartDate = dtSelectedDate

            Case DayOfWeek.Tuesday
                GetStartDate = dtSelectedDate.AddDays(-1)

            Case DayOfWeek.Wednesday
                GetStartDate = dtSelectedDate.AddDays(-2)

            Case DayOfWeek.Thursday
                GetStartDate = dtSelectedDate.AddDays(-3)

            Case DayOfWeek.Friday
                GetStartDate = dtSelectedDate.AddDays(-4)

            Case DayOfWeek.Saturday
                GetStartDate = dtSelectedDate.AddDays(-5)

        End Select

    End Function

#End Region

#Region " End Date of the Week "

    ''' <summary>
    ''' Returns the Sunday that closes the week GetStartDate opens, so for any input GetEndDate
    ''' minus GetStartDate is exactly 6 days. A Monday moves forward 6 days, and a Sunday is
    ''' returned as it is, time of day included.
    ''' </summary>
    Public Shared Function GetEndDate(ByVal dtSelectedDate As DateTime) As DateTime


        Select Case dtSelectedDate.DayOfWeek
            Case DayOfWeek.Sunday
                GetEndDate = dtSelectedDate

            Case DayOfWeek.Monday
                GetEndDate = dtSelectedDate.AddDays(6)

            Case DayOfWeek.Tuesday
                GetEndDate = dtSelectedDate.AddDays(5)

            Case DayOfWeek.Wednesday
                GetEndDate = dtSelectedDate.AddDays(4)

            Case DayOfWeek.Thursday
                GetEndDate = dtSelectedDate.AddDays(3)

            Case DayOfWeek.Friday
                GetEndDate = dtSelectedDate.AddDays(2)

            Case DayOfWeek.Saturday
                GetEndDate = dtSelectedDate.AddDays(1)

        End Select

    End Function

#End Region

#Region "Enum"

    ''' <summary>
    ''' Inside this class the name Status means this enum, which is why GetStatus and
    ''' GetStatusByStatusId write Global.TTS.Status for the class. Enabled to Submitted_to_Employee
    ''' run 1 to 6, 7 has no member, and Available to Completed_Project run 8 to 20, so inserting a
    ''' member shifts every later value.
    ''' </summary>
    Public Enum Status As Byte
        Enabled = 1
        Disabled
        Deleted
        Approved
        Rejected
        Submitted_to_Employee
        Available = 8
        Not_Available
        Submitted_to_Client
        Started_TASK
        OnHold_TASK
        InProgress_TASK
        Cancelled_TASK
        Completed_TASK
        Started_Project
        OnHold_Project
        InProgress_Project
        Cancelled_Project
        Completed_Project
    End Enum

    Public Enum ApprovalType As Byte
        Project_Manager = 1
        Client_Manager
        Project_Manager_then_Client_Manager
    End Enum

    ''' <summary>
    ''' Each member carries its amount as its enum value, so reading one means converting it:
    ''' CInt(Product_Prices.Product_Hosted_Enterprise) is 180. Product_ID below numbers the same
    ''' four products 1 to 4 in the same member order.
    ''' </summary>
    Public Enum Product_Prices As Integer
        Product_Hosted_Standard = 4
        Product_Hosted_Enterprise = 180
        Product_InHouse_Standard = 25
        Product_InHouse_Enterprise = 1500
    End Enum

    Public Enum Product_ID As Integer
        Product_Hosted_Standard = 1
        Product_Hosted_Enterprise
        Product_InHouse_Standard
        Product_InHouse_Enterprise
    End Enum


    ''' <summary>
    ''' Starts at 2, so Standard, Enterprise and Activation are 2, 3 and 4, and no member has the
    ''' value 1.
    ''' </summary>
    Public Enum License_ProductId As Integer
        Standard = 2
        Enterprise
        Activation
    End Enum

    Public Enum AccountType As Byte
        Owner = 1
        Hosted
        In_Hose
    End Enum

    Public Enum TimeOffCodeSession As Byte
        Weekly = 1
        Monthly
        SemiMonthly
        Yearly
    End Enum

    Public Enum TimeOffCodeType As Byte '(Period over which access accrues)
        Reset = 1
        Accrual
    End Enum

    Public Enum RecipientType As Byte
        Employee = 1
        Client_Employee
        Account
    End Enum

    Public Enum EmployeeType As Byte
        FullTime = 1
    End Enum

    ''' <summary>
    ''' Numbered 1 to 7 in member order; the brackets around Search only escape the identifier, and
    ''' the member is still named Search.
    ''' </summary>
    Public Enum ButtonEvents As Integer
        Add = 1
        Edit
        Save
        Update
        Delete
        [Search]
        Cancel
    End Enum

    ''' <summary>
    ''' ApprovalMenu, ProjectMenu, TimesheetMenu, ExpenseMenu and AdminMenu all give Constant the
    ''' value 800, and their other entries are multiples of 1000 from 11000 upward. ReportMenu keeps
    ''' Constant at 800 but counts its entries from 1000.
    ''' </summary>
    Public Enum ApprovalMenu As Integer
        Constant = 800
        Approval = 11000
        History = 12000
    End Enum

    Public Enum ProjectMenu As Integer
        Constant = 800
        Client = 11000
        Project = 12000
    End Enum

    Public Enum TimesheetMenu As Integer
        Constant = 800
        TimesheetStatus = 12000
    End Enum

    Public Enum ReportMenu As Integer
        Constant = 800
        Timesheet = 1000
        Expense = 2000
        Employee = 3000
        Invoice = 4000
        Project = 5000
    End Enum

    Public Enum ExpenseMenu As Integer
        Constant = 800
        Expense = 11000
        ExpenseStatus = 12000
    End Enum

    Public Enum MenuGroup As Integer
        Admin = 1
        Project
        Timesheet
        Expense
        Approval
        Report
    End Enum

    Public Enum AdminMenu As Integer
        Constant = 800
        Setup = 11000
        Historical = 12000
        Employee = 13000
        Client = 14000
        Code = 15000
        Project = 16000
        Timesheet = 17000
        TimeOff = 18000
    End Enum

    ''' <summary>
    ''' Seven privileges numbered 1 to 7 in member order; a member inserted before another shifts
    ''' that member's value by one.
    ''' </summary>
    Public Enum FilePrivileges As Integer
        Add_Save_Item = 1
        Edit_Update_item
        Delete_Item
        Search_Item
        Show_Item
        Verify_Authentication
        Drilldown_Links
    End Enum

    Public Enum TimesheetType As Integer
        Time_Entry = 1
        Task_Entry
    End Enum

    ''' <summary>
    ''' Only 1, 6, 7 and 8 are named; role values 2 to 5 have no member here. EditMasterTable is a
    ''' RoleId of tblRole, as Employee.IsEmployeeHaveRole compares it.
    ''' </summary>
    Public Class Role
        Public Const System_Administrator As Byte = 1
        Public Const Application_Administrator As Byte = 6
        Public Const Project_Manager As Byte = 7
        Public Const Download_Application_Administrator As Byte = 8
        Public Const EditMasterTable As String = "525c74c4-98a5-48c2-9f84-d9655c4f8bfc"
    End Class

    ''' <summary>
    ''' The only member, Working, is 24; CInt(Hours.Working) gives that number where an Integer is
    ''' needed.
    ''' </summary>
    Public Enum Hours As Integer
        Working = 24
    End Enum

    Public Enum BusinessType As Integer
        Host_Statar = 5
        Host_Bussiness = 10
        Host_Advance = 199
        InHouse_Stater = 45
        InHouse_Bussiness = 90
        InHouse_Advance = 999
    End Enum

    ''' <summary>
    ''' Both is 3, which equals Billable Or Non_Billable (1 Or 2), but the enum has no Flags
    ''' attribute, so Both is a value of its own.
    ''' </summary>
    Public Enum Billing As Byte
        Billable = 1
        Non_Billable
        Both
    End Enum

    Public Enum TimesheetMode As Byte
        Add = 1
        Edit
        Submit
    End Enum

    Public Enum color As Integer
        Blue = 5

    End Enum

    ''' <summary>
    ''' Twenty-three templates numbered in member order: the ten _Client members take 1 to 10,
    ''' Timesheet_OverDue is 11, the ten _PM members take 12 to 21, and the two Forgot_Password
    ''' members are 22 and 23. Inserting a member renumbers everything after it.
    ''' </summary>
    Public Enum EMailTemplate As Integer
        Timesheet_Submit_Client = 1
        Timesheet_UnSubmit_Client
        Expense_Submit_Client
        Expense_UnSubmit_Client
        Timesheet_Approval_Client
        Timesheet_Reject_Client
        Expense_Approval_Client
        Expense_Reject_Client
        Timesheet_Awainting_Client
        Expense_Awainting_Client
        Timesheet_OverDue
        Timesheet_Submit_PM
        Timesheet_UnSubmit_PM
        Expense_Submit_PM
        Expense_UnSubmit_PM
        Timesheet_Approve_PM
        Timesheet_Reject_PM
        Expense_Approve_PM
        Expense_Reject_PM
        Timesheet_Awaiting_PM
        Expense_Awaiting_PM
        Forgot_Password_Employee
        Forgot_Password_Client
    End Enum

#End Region

End Class
