using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.CodeDom.Compiler;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace DalvaNix.My {
    [HideModuleName]
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    internal static class MyProject {
        [HelpKeyword("My.Computer")]
        internal static MyComputer Computer {
            [DebuggerHidden]
            get {
                return m_ComputerObjectProvider.GetInstance;
            }
        }

        [HelpKeyword("My.Application")]
        internal static MyApplication Application {
            [DebuggerHidden]
            get {
                return m_AppObjectProvider.GetInstance;
            }
        }

        [HelpKeyword("My.User")]
        internal static Microsoft.VisualBasic.ApplicationServices.User User {
            [DebuggerHidden]
            get {
                return m_UserObjectProvider.GetInstance;
            }
        }

        [HelpKeyword("My.Forms")]
        internal static MyForms Forms {
            [DebuggerHidden]
            get {
                return m_MyFormsObjectProvider.GetInstance;
            }
        }

        [HelpKeyword("My.WebServices")]
        internal static MyWebServices WebServices {
            [DebuggerHidden]
            get {
                return m_MyWebServicesObjectProvider.GetInstance;
            }
        }

        private static readonly ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new ThreadSafeObjectProvider<MyComputer>();

        private static readonly ThreadSafeObjectProvider<MyApplication> m_AppObjectProvider = new ThreadSafeObjectProvider<MyApplication>();

        private static readonly ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User> m_UserObjectProvider = new ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User>();

        private static ThreadSafeObjectProvider<MyForms> m_MyFormsObjectProvider = new ThreadSafeObjectProvider<MyForms>();

        private static readonly ThreadSafeObjectProvider<MyWebServices> m_MyWebServicesObjectProvider = new ThreadSafeObjectProvider<MyWebServices>();

        [EditorBrowsable(EditorBrowsableState.Never)]
        [MyGroupCollection("System.Windows.Forms.Form", "Create__Instance__", "Dispose__Instance__", "My.MyProject.Forms")]
        internal sealed class MyForms {
            [EditorBrowsable(EditorBrowsableState.Never)]
            public AboutForm m_AboutForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddAccessLevel m_AddAccessLevel;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddCard m_AddCard;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddDevice m_AddDeviceNew;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddEventHoliday m_AddEventHoliday;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddRecurringHoliday m_AddRecurringHoliday;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AddSchedule m_AddSchedule;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public AutoSyncConfigForm m_AutoSyncConfigForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public BulkAdd m_BulkAdd;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CardholdersForm m_CardholdersForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ClientOptionsForm m_ClientOptionsForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ClockSet m_ClockSet;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ClockSetHighpowerOne m_ClockSetHighpowerOne;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CommandSend m_CommandSend;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public CopyAccessLevel m_CopyAccessLevel;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public DatabaseConnectionForm m_DatabaseConnectionForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public DatabaseOptionsForm m_DatabaseOptionsForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public DoorProperties m_DoorProperties;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EditDeviceProperties m_EditDeviceProperties;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EditSchedule m_EditSchedule;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EmailSMTPConfigClass m_EmailSMTPConfigClass;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EmailTestSendTo m_EmailTestSendTo;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EmailTriggerByCardholderClass m_EmailTriggerByCardholderClass;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EmailTriggerByIDClass m_EmailTriggerByIDClass;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EmailTriggerRemovalClass m_EmailTriggerRemovalClass;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public EnrollmentReaderProperties m_EnrollmentReaderProperties;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CardsExpirationReport m_Generator_CardsExpirationReport;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CardsExpirationReportExtended m_Generator_CardsExpirationReportExtended;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CustomActivityReport m_Generator_CustomActivityReport;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CustomActivityReportByAdmin m_Generator_CustomActivityReportByAdmin;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CustomActivityReportByCardholder m_Generator_CustomActivityReportByCardholder;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CustomActivityReportByDoor m_Generator_CustomActivityReportByDoor;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_CustomActivityReportEmail m_Generator_CustomActivityReportEmail;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Generator_VisitsReport m_Generator_VisitsReport;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public HistoryPurge m_HistoryPurge;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public LogIn m_LogIn;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Main m_Main;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public MessageFiltering m_MessageFiltering;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public MoveCard m_MoveCard;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public OrderCardsForm m_OrderCardsForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public PurgeIntervalForm m_PurgeIntervalForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public RenameDataField m_RenameDataField;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Activity m_ReportForm_Activity;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_AdminActivity m_ReportForm_AdminActivity;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_AdminComplete m_ReportForm_AdminComplete;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_AdminCondensed m_ReportForm_AdminCondensed;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_AwCards m_ReportForm_AwCards;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Cardholder m_ReportForm_Cardholder;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_CardholderFPActive m_ReportForm_CardholderFPActive;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Cards m_ReportForm_Cards;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_CardsB m_ReportForm_CardsB;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_CHComplete m_ReportForm_CHComplete;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_CHwCards m_ReportForm_CHwCards;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Devices m_ReportForm_Devices;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_DoorActivity m_ReportForm_DoorActivity;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Doors m_ReportForm_Doors;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_EventHolidays m_ReportForm_EventHolidays;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_RecurringHolidays m_ReportForm_RecurringHolidays;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_UserActivity m_ReportForm_UserActivity;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ReportForm_Visits m_ReportForm_Visits;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public ResolveDeviceForm m_ResolveDeviceForm;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public Search m_Search;

            [EditorBrowsable(EditorBrowsableState.Never)]
            public TCPIPSearch m_TCPIPSearch;

            [ThreadStatic]
            private static Hashtable? m_FormBeingCreated;

            public AboutForm AboutForm {
                [DebuggerHidden]
                get {
                    m_AboutForm = Create__Instance__(m_AboutForm);
                    return m_AboutForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AboutForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AboutForm);
                }
            }

            public AddAccessLevel AddAccessLevel {
                [DebuggerHidden]
                get {
                    m_AddAccessLevel = Create__Instance__(m_AddAccessLevel);
                    return m_AddAccessLevel;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddAccessLevel)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddAccessLevel);
                }
            }

            public AddCard AddCard {
                [DebuggerHidden]
                get {
                    m_AddCard = Create__Instance__(m_AddCard);
                    return m_AddCard;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddCard)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddCard);
                }
            }

            public AddDevice AddDeviceNew {
                [DebuggerHidden]
                get {
                    m_AddDeviceNew = Create__Instance__(m_AddDeviceNew);
                    return m_AddDeviceNew;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddDeviceNew)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddDeviceNew);
                }
            }

            public AddEventHoliday AddEventHoliday {
                [DebuggerHidden]
                get {
                    m_AddEventHoliday = Create__Instance__(m_AddEventHoliday);
                    return m_AddEventHoliday;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddEventHoliday)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddEventHoliday);
                }
            }

            public AddRecurringHoliday AddRecurringHoliday {
                [DebuggerHidden]
                get {
                    m_AddRecurringHoliday = Create__Instance__(m_AddRecurringHoliday);
                    return m_AddRecurringHoliday;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddRecurringHoliday)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddRecurringHoliday);
                }
            }

            public AddSchedule AddSchedule {
                [DebuggerHidden]
                get {
                    m_AddSchedule = Create__Instance__(m_AddSchedule);
                    return m_AddSchedule;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AddSchedule)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AddSchedule);
                }
            }

            public AutoSyncConfigForm AutoSyncConfigForm {
                [DebuggerHidden]
                get {
                    m_AutoSyncConfigForm = Create__Instance__(m_AutoSyncConfigForm);
                    return m_AutoSyncConfigForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_AutoSyncConfigForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_AutoSyncConfigForm);
                }
            }

            public BulkAdd BulkAdd {
                [DebuggerHidden]
                get {
                    m_BulkAdd = Create__Instance__(m_BulkAdd);
                    return m_BulkAdd;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_BulkAdd)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_BulkAdd);
                }
            }

            public CardholdersForm CardholdersForm {
                [DebuggerHidden]
                get {
                    m_CardholdersForm = Create__Instance__(m_CardholdersForm);
                    return m_CardholdersForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_CardholdersForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_CardholdersForm);
                }
            }

            public ClientOptionsForm ClientOptionsForm {
                [DebuggerHidden]
                get {
                    m_ClientOptionsForm = Create__Instance__(m_ClientOptionsForm);
                    return m_ClientOptionsForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ClientOptionsForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ClientOptionsForm);
                }
            }

            public ClockSet ClockSet {
                [DebuggerHidden]
                get {
                    m_ClockSet = Create__Instance__(m_ClockSet);
                    return m_ClockSet;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ClockSet)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ClockSet);
                }
            }

            public ClockSetHighpowerOne ClockSetHighpowerOne {
                [DebuggerHidden]
                get {
                    m_ClockSetHighpowerOne = Create__Instance__(m_ClockSetHighpowerOne);
                    return m_ClockSetHighpowerOne;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ClockSetHighpowerOne)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ClockSetHighpowerOne);
                }
            }

            public CommandSend CommandSend {
                [DebuggerHidden]
                get {
                    m_CommandSend = Create__Instance__(m_CommandSend);
                    return m_CommandSend;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_CommandSend)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_CommandSend);
                }
            }

            public CopyAccessLevel CopyAccessLevel {
                [DebuggerHidden]
                get {
                    m_CopyAccessLevel = Create__Instance__(m_CopyAccessLevel);
                    return m_CopyAccessLevel;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_CopyAccessLevel)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_CopyAccessLevel);
                }
            }

            public DatabaseConnectionForm DatabaseConnectionForm {
                [DebuggerHidden]
                get {
                    m_DatabaseConnectionForm = Create__Instance__(m_DatabaseConnectionForm);
                    return m_DatabaseConnectionForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_DatabaseConnectionForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_DatabaseConnectionForm);
                }
            }

            public DatabaseOptionsForm DatabaseOptionsForm {
                [DebuggerHidden]
                get {
                    m_DatabaseOptionsForm = Create__Instance__(m_DatabaseOptionsForm);
                    return m_DatabaseOptionsForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_DatabaseOptionsForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_DatabaseOptionsForm);
                }
            }

            public DoorProperties DoorProperties {
                [DebuggerHidden]
                get {
                    m_DoorProperties = Create__Instance__(m_DoorProperties);
                    return m_DoorProperties;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_DoorProperties)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_DoorProperties);
                }
            }

            public EditDeviceProperties EditDeviceProperties {
                [DebuggerHidden]
                get {
                    m_EditDeviceProperties = Create__Instance__(m_EditDeviceProperties);
                    return m_EditDeviceProperties;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EditDeviceProperties)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EditDeviceProperties);
                }
            }

            public EditSchedule EditSchedule {
                [DebuggerHidden]
                get {
                    m_EditSchedule = Create__Instance__(m_EditSchedule);
                    return m_EditSchedule;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EditSchedule)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EditSchedule);
                }
            }

            public EmailSMTPConfigClass EmailSMTPConfigClass {
                [DebuggerHidden]
                get {
                    m_EmailSMTPConfigClass = Create__Instance__(m_EmailSMTPConfigClass);
                    return m_EmailSMTPConfigClass;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EmailSMTPConfigClass)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EmailSMTPConfigClass);
                }
            }

            public EmailTestSendTo EmailTestSendTo {
                [DebuggerHidden]
                get {
                    m_EmailTestSendTo = Create__Instance__(m_EmailTestSendTo);
                    return m_EmailTestSendTo;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EmailTestSendTo)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EmailTestSendTo);
                }
            }

            public EmailTriggerByCardholderClass EmailTriggerByCardholderClass {
                [DebuggerHidden]
                get {
                    m_EmailTriggerByCardholderClass = Create__Instance__(m_EmailTriggerByCardholderClass);
                    return m_EmailTriggerByCardholderClass;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EmailTriggerByCardholderClass)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EmailTriggerByCardholderClass);
                }
            }

            public EmailTriggerByIDClass EmailTriggerByIDClass {
                [DebuggerHidden]
                get {
                    m_EmailTriggerByIDClass = Create__Instance__(m_EmailTriggerByIDClass);
                    return m_EmailTriggerByIDClass;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EmailTriggerByIDClass)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EmailTriggerByIDClass);
                }
            }

            public EmailTriggerRemovalClass EmailTriggerRemovalClass {
                [DebuggerHidden]
                get {
                    m_EmailTriggerRemovalClass = Create__Instance__(m_EmailTriggerRemovalClass);
                    return m_EmailTriggerRemovalClass;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EmailTriggerRemovalClass)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EmailTriggerRemovalClass);
                }
            }

            public EnrollmentReaderProperties EnrollmentReaderProperties {
                [DebuggerHidden]
                get {
                    m_EnrollmentReaderProperties = Create__Instance__(m_EnrollmentReaderProperties);
                    return m_EnrollmentReaderProperties;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_EnrollmentReaderProperties)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_EnrollmentReaderProperties);
                }
            }

            public Generator_CardsExpirationReport Generator_CardsExpirationReport {
                [DebuggerHidden]
                get {
                    m_Generator_CardsExpirationReport = Create__Instance__(m_Generator_CardsExpirationReport);
                    return m_Generator_CardsExpirationReport;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CardsExpirationReport)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CardsExpirationReport);
                }
            }

            public Generator_CardsExpirationReportExtended Generator_CardsExpirationReportExtended {
                [DebuggerHidden]
                get {
                    m_Generator_CardsExpirationReportExtended = Create__Instance__(m_Generator_CardsExpirationReportExtended);
                    return m_Generator_CardsExpirationReportExtended;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CardsExpirationReportExtended)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CardsExpirationReportExtended);
                }
            }

            public Generator_CustomActivityReport Generator_CustomActivityReport {
                [DebuggerHidden]
                get {
                    m_Generator_CustomActivityReport = Create__Instance__(m_Generator_CustomActivityReport);
                    return m_Generator_CustomActivityReport;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CustomActivityReport)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CustomActivityReport);
                }
            }

            public Generator_CustomActivityReportByAdmin Generator_CustomActivityReportByAdmin {
                [DebuggerHidden]
                get {
                    m_Generator_CustomActivityReportByAdmin = Create__Instance__(m_Generator_CustomActivityReportByAdmin);
                    return m_Generator_CustomActivityReportByAdmin;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CustomActivityReportByAdmin)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CustomActivityReportByAdmin);
                }
            }

            public Generator_CustomActivityReportByCardholder Generator_CustomActivityReportByCardholder {
                [DebuggerHidden]
                get {
                    m_Generator_CustomActivityReportByCardholder = Create__Instance__(m_Generator_CustomActivityReportByCardholder);
                    return m_Generator_CustomActivityReportByCardholder;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CustomActivityReportByCardholder)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CustomActivityReportByCardholder);
                }
            }

            public Generator_CustomActivityReportByDoor Generator_CustomActivityReportByDoor {
                [DebuggerHidden]
                get {
                    m_Generator_CustomActivityReportByDoor = Create__Instance__(m_Generator_CustomActivityReportByDoor);
                    return m_Generator_CustomActivityReportByDoor;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CustomActivityReportByDoor)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CustomActivityReportByDoor);
                }
            }

            public Generator_CustomActivityReportEmail Generator_CustomActivityReportEmail {
                [DebuggerHidden]
                get {
                    m_Generator_CustomActivityReportEmail = Create__Instance__(m_Generator_CustomActivityReportEmail);
                    return m_Generator_CustomActivityReportEmail;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_CustomActivityReportEmail)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_CustomActivityReportEmail);
                }
            }

            public Generator_VisitsReport Generator_VisitsReport {
                [DebuggerHidden]
                get {
                    m_Generator_VisitsReport = Create__Instance__(m_Generator_VisitsReport);
                    return m_Generator_VisitsReport;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Generator_VisitsReport)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Generator_VisitsReport);
                }
            }

            public HistoryPurge HistoryPurge {
                [DebuggerHidden]
                get {
                    m_HistoryPurge = Create__Instance__(m_HistoryPurge);
                    return m_HistoryPurge;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_HistoryPurge)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_HistoryPurge);
                }
            }

            public LogIn LogIn {
                [DebuggerHidden]
                get {
                    m_LogIn = Create__Instance__(m_LogIn);
                    return m_LogIn;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_LogIn)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_LogIn);
                }
            }

            public Main Main {
                [DebuggerHidden]
                get {
                    m_Main = Create__Instance__(m_Main);
                    return m_Main;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Main)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Main);
                }
            }

            public MessageFiltering MessageFiltering {
                [DebuggerHidden]
                get {
                    m_MessageFiltering = Create__Instance__(m_MessageFiltering);
                    return m_MessageFiltering;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_MessageFiltering)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_MessageFiltering);
                }
            }

            public MoveCard MoveCard {
                [DebuggerHidden]
                get {
                    m_MoveCard = Create__Instance__(m_MoveCard);
                    return m_MoveCard;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_MoveCard)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_MoveCard);
                }
            }

            public OrderCardsForm OrderCardsForm {
                [DebuggerHidden]
                get {
                    m_OrderCardsForm = Create__Instance__(m_OrderCardsForm);
                    return m_OrderCardsForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_OrderCardsForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_OrderCardsForm);
                }
            }

            public PurgeIntervalForm PurgeIntervalForm {
                [DebuggerHidden]
                get {
                    m_PurgeIntervalForm = Create__Instance__(m_PurgeIntervalForm);
                    return m_PurgeIntervalForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_PurgeIntervalForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_PurgeIntervalForm);
                }
            }

            public RenameDataField RenameDataField {
                [DebuggerHidden]
                get {
                    m_RenameDataField = Create__Instance__(m_RenameDataField);
                    return m_RenameDataField;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_RenameDataField)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_RenameDataField);
                }
            }

            public ReportForm_Activity ReportForm_Activity {
                [DebuggerHidden]
                get {
                    m_ReportForm_Activity = Create__Instance__(m_ReportForm_Activity);
                    return m_ReportForm_Activity;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Activity)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Activity);
                }
            }

            public ReportForm_AdminActivity ReportForm_AdminActivity {
                [DebuggerHidden]
                get {
                    m_ReportForm_AdminActivity = Create__Instance__(m_ReportForm_AdminActivity);
                    return m_ReportForm_AdminActivity;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_AdminActivity)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_AdminActivity);
                }
            }

            public ReportForm_AdminComplete ReportForm_AdminComplete {
                [DebuggerHidden]
                get {
                    m_ReportForm_AdminComplete = Create__Instance__(m_ReportForm_AdminComplete);
                    return m_ReportForm_AdminComplete;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_AdminComplete)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_AdminComplete);
                }
            }

            public ReportForm_AdminCondensed ReportForm_AdminCondensed {
                [DebuggerHidden]
                get {
                    m_ReportForm_AdminCondensed = Create__Instance__(m_ReportForm_AdminCondensed);
                    return m_ReportForm_AdminCondensed;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_AdminCondensed)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_AdminCondensed);
                }
            }

            public ReportForm_AwCards ReportForm_AwCards {
                [DebuggerHidden]
                get {
                    m_ReportForm_AwCards = Create__Instance__(m_ReportForm_AwCards);
                    return m_ReportForm_AwCards;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_AwCards)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_AwCards);
                }
            }

            public ReportForm_Cardholder ReportForm_Cardholder {
                [DebuggerHidden]
                get {
                    m_ReportForm_Cardholder = Create__Instance__(m_ReportForm_Cardholder);
                    return m_ReportForm_Cardholder;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Cardholder)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Cardholder);
                }
            }

            public ReportForm_CardholderFPActive ReportForm_CardholderFPActive {
                [DebuggerHidden]
                get {
                    m_ReportForm_CardholderFPActive = Create__Instance__(m_ReportForm_CardholderFPActive);
                    return m_ReportForm_CardholderFPActive;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_CardholderFPActive)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_CardholderFPActive);
                }
            }

            public ReportForm_Cards ReportForm_Cards {
                [DebuggerHidden]
                get {
                    m_ReportForm_Cards = Create__Instance__(m_ReportForm_Cards);
                    return m_ReportForm_Cards;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Cards)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Cards);
                }
            }

            public ReportForm_CardsB ReportForm_CardsB {
                [DebuggerHidden]
                get {
                    m_ReportForm_CardsB = Create__Instance__(m_ReportForm_CardsB);
                    return m_ReportForm_CardsB;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_CardsB)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_CardsB);
                }
            }

            public ReportForm_CHComplete ReportForm_CHComplete {
                [DebuggerHidden]
                get {
                    m_ReportForm_CHComplete = Create__Instance__(m_ReportForm_CHComplete);
                    return m_ReportForm_CHComplete;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_CHComplete)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_CHComplete);
                }
            }

            public ReportForm_CHwCards ReportForm_CHwCards {
                [DebuggerHidden]
                get {
                    m_ReportForm_CHwCards = Create__Instance__(m_ReportForm_CHwCards);
                    return m_ReportForm_CHwCards;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_CHwCards)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_CHwCards);
                }
            }

            public ReportForm_Devices ReportForm_Devices {
                [DebuggerHidden]
                get {
                    m_ReportForm_Devices = Create__Instance__(m_ReportForm_Devices);
                    return m_ReportForm_Devices;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Devices)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Devices);
                }
            }

            public ReportForm_DoorActivity ReportForm_DoorActivity {
                [DebuggerHidden]
                get {
                    m_ReportForm_DoorActivity = Create__Instance__(m_ReportForm_DoorActivity);
                    return m_ReportForm_DoorActivity;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_DoorActivity)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_DoorActivity);
                }
            }

            public ReportForm_Doors ReportForm_Doors {
                [DebuggerHidden]
                get {
                    m_ReportForm_Doors = Create__Instance__(m_ReportForm_Doors);
                    return m_ReportForm_Doors;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Doors)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Doors);
                }
            }

            public ReportForm_EventHolidays ReportForm_EventHolidays {
                [DebuggerHidden]
                get {
                    m_ReportForm_EventHolidays = Create__Instance__(m_ReportForm_EventHolidays);
                    return m_ReportForm_EventHolidays;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_EventHolidays)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_EventHolidays);
                }
            }

            public ReportForm_RecurringHolidays ReportForm_RecurringHolidays {
                [DebuggerHidden]
                get {
                    m_ReportForm_RecurringHolidays = Create__Instance__(m_ReportForm_RecurringHolidays);
                    return m_ReportForm_RecurringHolidays;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_RecurringHolidays)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_RecurringHolidays);
                }
            }

            public ReportForm_UserActivity ReportForm_UserActivity {
                [DebuggerHidden]
                get {
                    m_ReportForm_UserActivity = Create__Instance__(m_ReportForm_UserActivity);
                    return m_ReportForm_UserActivity;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_UserActivity)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_UserActivity);
                }
            }

            public ReportForm_Visits ReportForm_Visits {
                [DebuggerHidden]
                get {
                    m_ReportForm_Visits = Create__Instance__(m_ReportForm_Visits);
                    return m_ReportForm_Visits;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ReportForm_Visits)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ReportForm_Visits);
                }
            }

            public ResolveDeviceForm ResolveDeviceForm {
                [DebuggerHidden]
                get {
                    m_ResolveDeviceForm = Create__Instance__(m_ResolveDeviceForm);
                    return m_ResolveDeviceForm;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_ResolveDeviceForm)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_ResolveDeviceForm);
                }
            }

            public Search Search {
                [DebuggerHidden]
                get {
                    m_Search = Create__Instance__(m_Search);
                    return m_Search;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_Search)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_Search);
                }
            }

            public TCPIPSearch TCPIPSearch {
                [DebuggerHidden]
                get {
                    m_TCPIPSearch = Create__Instance__(m_TCPIPSearch);
                    return m_TCPIPSearch;
                }
                [DebuggerHidden]
                set {
                    if (value == (object)m_TCPIPSearch)
                        return;
                    if (value is not null) {
                        throw new ArgumentException("Property can only be set to Nothing");
                    }

                    Dispose__Instance__(ref m_TCPIPSearch);
                }
            }

            [DebuggerHidden]
            private static T Create__Instance__<T>(T Instance) where T : Form, new() {
                if (Instance is null || Instance.IsDisposed) {
                    if (m_FormBeingCreated is not null) {
                        if (m_FormBeingCreated.ContainsKey(typeof(T))) {
                            throw new InvalidOperationException(Utils.GetResourceString("WinForms_RecursiveFormCreate"));
                        }
                    }
                    else {
                        m_FormBeingCreated = new Hashtable();
                    }

                    m_FormBeingCreated.Add(typeof(T), null);
                    try {
                        return new T();
                    }
                    catch (System.Reflection.TargetInvocationException ex) when (ex.InnerException is not null) {
                        throw new InvalidOperationException(Utils.GetResourceString("WinForms_SeeInnerException", ex.InnerException.Message), ex.InnerException);
                    }
                    finally {
                        m_FormBeingCreated.Remove(typeof(T));
                    }
                }

                return Instance;
            }

            [DebuggerHidden]
            private void Dispose__Instance__<T>(ref T instance) where T : Form {
                instance.Dispose();
                instance = null;
            }

            [DebuggerHidden]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyForms() {
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public override bool Equals(object? o) {
                return base.Equals(o);
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public override int GetHashCode() {
                return base.GetHashCode();
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            internal new Type GetType() {
                return typeof(MyForms);
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            public override string? ToString() {
                return base.ToString();
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        [MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        internal sealed class MyWebServices {
            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden]
            public override bool Equals(object? o) {
                return base.Equals(o);
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden]
            public override int GetHashCode() {
                return base.GetHashCode();
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden]
            internal new Type GetType() {
                return typeof(MyWebServices);
            }

            [EditorBrowsable(EditorBrowsableState.Never)]
            [DebuggerHidden]
            public override string? ToString() {
                return base.ToString();
            }

            [DebuggerHidden]
            private static T Create__Instance__<T>(T instance) where T : new() {
                if (instance is null)
                    return new T();
                return instance;
            }

            [DebuggerHidden]
            private void Dispose__Instance__<T>(ref T instance) {
                instance = default(T)!;
            }

            [DebuggerHidden]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public MyWebServices() {
            }
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        [ComVisible(false)]
        internal sealed class ThreadSafeObjectProvider<T> where T : new() {
            [ThreadStatic]
            private static T m_ThreadStaticValue;

            internal T GetInstance {
                [DebuggerHidden]
                get {
                    if (m_ThreadStaticValue is null) {
                        m_ThreadStaticValue = new T();
                    }
                    return m_ThreadStaticValue;
                }
            }

            [DebuggerHidden]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public ThreadSafeObjectProvider() {}
        }
    }
}
