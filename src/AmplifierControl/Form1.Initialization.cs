/*
 * Sets up the amplifier control window. It declares the form's shared flags, counters and LED
 * state arrays, and names each control after the constructor has built it. Each interactive
 * control is exposed through a property whose setter moves the control's event handler from the
 * old instance to the new one. Brushes, pens and a string format are kept for the custom painting
 * of the LED and status panels. The WndProc override watches Windows device-change notifications,
 * refreshes the adaptor list when hardware is added, removed or reconfigured, and passes the
 * message on to upd.
 */
using System;
using System.Drawing;
using System.Timers;
using System.Windows.Forms;
using NationalInstruments.NI4882;


namespace AmplifierControl
{
    public partial class Form1 : Form
    {
        #region "Initialization"

        /// <summary>
        /// Starts at zero when the form is built; nothing in this file increments or resets it.
        /// </summary>
        private int ErrorCount = 0;
        /// <summary>
        /// Starts false each time a Form1 is constructed; this file never sets it to true.
        /// </summary>
        private bool ExitApp = false;
        /// <summary>
        /// The three size defaults all start at zero, so any code that reads them before they are
        /// assigned gets a zero width or height, not the designer's size.
        /// </summary>
        private int WindowWidth_Default = 0;
        private int WindowHeight_Default = 0;
        private int ButtonHeight_Default = 0;
        /// <summary>
        /// Starts false; WndProc calls UpdateAdaptors without checking or setting this flag.
        /// </summary>
        private bool in_update_adaptors = false;
        /// <summary>
        /// Starts false, so until it is set, any test of this flag treats the connected amplifier
        /// as not of the GSI type.
        /// </summary>
        private bool amp_type_gsi = false;
        /// <summary>
        /// Starts at zero; this file does not take its value from the nudAmpUpdateTime control.
        /// </summary>
        private int serPollTime = 0;
        /// <summary>
        /// The three GSI LED columns hold 9, 9 and 6 entries, 24 in all. A new bool array starts
        /// with every entry false, so each LED reads as off until something fills it in. An index
        /// past 8 in the first two columns, or past 5 in the third, throws
        /// IndexOutOfRangeException.
        /// </summary>
        private bool[] AutoReadAmpGsiLedsCol1 = new bool[9];
        private bool[] AutoReadAmpGsiLedsCol2 = new bool[9];
        private bool[] AutoReadAmpGsiLedsCol3 = new bool[6];


        /// <summary>
        /// InitializeComponent creates the backing control fields, so it has to run before the Name
        /// assignments below. Otherwise those assignments would dereference null fields and throw
        /// NullReferenceException.
        /// </summary>
        public Form1()
        {
            InitializeComponent();
            // Each control's Name is the wrapper property's name without the leading underscore.
            // Any lookup by Name, such as Controls.Find or the Controls string indexer, and any
            // comparison against a sender's Name, depends on these exact strings. Renaming one
            // makes such lookups fail without any error.
            _btnAmpScan.Name = "btnAmpScan";
            _lbxAmpDevice.Name = "lbxAmpDevice";
            _btnAmpSDC.Name = "btnAmpSDC";
            _btnAmpIFC.Name = "btnAmpIFC";
            _tcAmpMode.Name = "tcAmpMode";
            _tabAmpPanel.Name = "tabAmpPanel";
            _pbxAmpGsiPanel.Name = "pbxAmpGsiPanel";
            _pbxAmpLocalLockout.Name = "pbxAmpLocalLockout";
            _pbxAmpFault.Name = "pbxAmpFault";
            _pbxAmpInterlock.Name = "pbxAmpInterlock";
            _pbxAmpButton.Name = "pbxAmpButton";
            _btnAmpPanel4.Name = "btnAmpPanel4";
            _btnAmpPanel3.Name = "btnAmpPanel3";
            _btnAmpPanel2.Name = "btnAmpPanel2";
            _btnAmpPanel1.Name = "btnAmpPanel1";
            _pbxAmpDisplay.Name = "pbxAmpDisplay";
            _btnHelpList.Name = "btnHelpList";
            _btnHelp.Name = "btnHelp";
            _btnAmpGsiStatus.Name = "btnAmpGsiStatus";
            _btnAmpGsiFTrip.Name = "btnAmpGsiFTrip";
            _btnAmpGsiFLoc.Name = "btnAmpGsiFLoc";
            _btnAmpType.Name = "btnAmpType";
            _cbxAmpStartupState.Name = "cbxAmpStartupState";
            _btnAmpStartupStateGet.Name = "btnAmpStartupStateGet";
            _btnAmpStandby2.Name = "btnAmpStandby2";
            _tbxAmpManualCustom.Name = "tbxAmpManualCustom";
            _btnAmpManualCustom.Name = "btnAmpManualCustom";
            _btnAmpLockedGet.Name = "btnAmpLockedGet";
            _btnAmpUnlock.Name = "btnAmpUnlock";
            _btnAmpLock.Name = "btnAmpLock";
            _btnAmpOper.Name = "btnAmpOper";
            _btnAmpSupplyC.Name = "btnAmpSupplyC";
            _btnAmpSupplyB.Name = "btnAmpSupplyB";
            _btnAmpSupplyA.Name = "btnAmpSupplyA";
            _btnAmpTemp.Name = "btnAmpTemp";
            _btnAmpSerialPoll.Name = "btnAmpSerialPoll";
            _btnAmpInterlock.Name = "btnAmpInterlock";
            _btnAmpFault.Name = "btnAmpFault";
            _btnAmpReflected.Name = "btnAmpReflected";
            _btnAmpPower.Name = "btnAmpPower";
            _btnAmpMute.Name = "btnAmpMute";
            _btnAmpUnmute.Name = "btnAmpUnmute";
            _btnAmpRuntime.Name = "btnAmpRuntime";
            _btnAmpUptime.Name = "btnAmpUptime";
            _btnAmpIdentify.Name = "btnAmpIdentify";
            _btnHelpInternal.Name = "btnHelpInternal";
            _btnAmpClearAll.Name = "btnAmpClearAll";
            _btnAmpSetSNText.Name = "btnAmpSetSNText";
            _btnAmpClearTemp.Name = "btnAmpClearTemp";
            _btnAmpDemoCheck.Name = "btnAmpDemoCheck";
            _btnAmpDemoOn.Name = "btnAmpDemoOn";
            _btnAmpDemoOff.Name = "btnAmpDemoOff";
            _btnAmpSetModel.Name = "btnAmpSetModel";
            _btnAmpSetManuf.Name = "btnAmpSetManuf";
            _btnAmpClearTime.Name = "btnAmpClearTime";
            _btnAmpSetSN.Name = "btnAmpSetSN";
            _btnAmpCalRead.Name = "btnAmpCalRead";
            _btnAmpCalApply.Name = "btnAmpCalApply";
            _pbxAmpStatusPicture.Name = "pbxAmpStatusPicture";
            _cbxAmpLocked.Name = "cbxAmpLocked";
            _btnAmpStandby.Name = "btnAmpStandby";
            _nudAmpUpdateTime.Name = "nudAmpUpdateTime";
            _btnAmpList.Name = "btnAmpList";
            _btnAmpUpdate.Name = "btnAmpUpdate";
            _btnAmpUpdateVerify.Name = "btnAmpUpdateVerify";
            _btnAmpUpdateQuery.Name = "btnAmpUpdateQuery";
            _btnAmpUpdateProgram.Name = "btnAmpUpdateProgram";
            _btnAmpUpdateErase.Name = "btnAmpUpdateErase";
            _btnAmpUpdateReset.Name = "btnAmpUpdateReset";
            _btnAmpUpdateStop.Name = "btnAmpUpdateStop";
            _btnAmpUpdateOpenHexfile.Name = "btnAmpUpdateOpenHexfile";
            _btnAmpUpdateStart.Name = "btnAmpUpdateStart";
        }

        /// <summary>
        /// Wraps the backing field so that assigning a button moves the Click subscription along
        /// with it. Example: assign button A, then button B, and btnAmpManualCustom_Click stays
        /// attached only to B. Assigning A twice still leaves a single subscription, because the
        /// old handler is removed before the new one is added.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpManualCustom
        {
            // Synchronized locks the Form1 instance while the accessor runs. This getter therefore
            // waits until any synchronized setter on the form has finished both its unsubscribe
            // and its subscribe steps.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpManualCustom;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                // The old control is unhooked first; without this it would keep raising
                // btnAmpManualCustom_Click after the property points elsewhere. A null field, as
                // before the first assignment, is skipped.
                if (_btnAmpManualCustom != null)
                {
                    _btnAmpManualCustom.Click -= btnAmpManualCustom_Click;
                }

                // Assigning null ends here with the field cleared and no handler attached to any
                // control.
                _btnAmpManualCustom = value;
                if (_btnAmpManualCustom != null)
                {
                    // The handler is attached only after the field is stored, so it goes onto
                    // exactly the control the getter now returns.
                    _btnAmpManualCustom.Click += btnAmpManualCustom_Click;
                }
            }
        }

        /// <summary>
        /// This second standby button uses btnStandby_Click, a handler without the btnAmp prefix,
        /// so clicking either standby button runs the same code.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpStandby2
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpStandby2;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpStandby2 != null)
                {
                    _btnAmpStandby2.Click -= btnStandby_Click;
                }

                _btnAmpStandby2 = value;
                if (_btnAmpStandby2 != null)
                {
                    _btnAmpStandby2.Click += btnStandby_Click;
                }
            }
        }

        /// <summary>
        /// The demo check, on and off buttons each get their own handler, so the three are separate
        /// actions rather than one shared toggle.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpDemoCheck
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpDemoCheck;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpDemoCheck != null)
                {
                    _btnAmpDemoCheck.Click -= btnAmpDemoCheck_Click;
                }

                _btnAmpDemoCheck = value;
                if (_btnAmpDemoCheck != null)
                {
                    _btnAmpDemoCheck.Click += btnAmpDemoCheck_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpDemoOn
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpDemoOn;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpDemoOn != null)
                {
                    _btnAmpDemoOn.Click -= btnAmpDemoOn_Click;
                }

                _btnAmpDemoOn = value;
                if (_btnAmpDemoOn != null)
                {
                    _btnAmpDemoOn.Click += btnAmpDemoOn_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpDemoOff
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpDemoOff;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpDemoOff != null)
                {
                    _btnAmpDemoOff.Click -= btnAmpDemoOff_Click;
                }

                _btnAmpDemoOff = value;
                if (_btnAmpDemoOff != null)
                {
                    _btnAmpDemoOff.Click += btnAmpDemoOff_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpClearTemp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpClearTemp;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpClearTemp != null)
                {
                    _btnAmpClearTemp.Click -= btnAmpClearTemp_Click;
                }

                _btnAmpClearTemp = value;
                if (_btnAmpClearTemp != null)
                {
                    _btnAmpClearTemp.Click += btnAmpClearTemp_Click;
                }
            }
        }

        /// <summary>
        /// The update tab's start button is wired to btnAmpBootload_Click, not to a handler named
        /// after the property; look for that name when tracing what starting an update does.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpUpdateStart
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateStart;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateStart != null)
                {
                    _btnAmpUpdateStart.Click -= btnAmpBootload_Click;
                }

                _btnAmpUpdateStart = value;
                if (_btnAmpUpdateStart != null)
                {
                    _btnAmpUpdateStart.Click += btnAmpBootload_Click;
                }
            }
        }

        /// <summary>
        /// The open-hex-file button follows the same swap pattern, and its handler name matches the
        /// property.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpUpdateOpenHexfile
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateOpenHexfile;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateOpenHexfile != null)
                {
                    _btnAmpUpdateOpenHexfile.Click -= btnAmpUpdateOpenHexfile_Click;
                }

                _btnAmpUpdateOpenHexfile = value;
                if (_btnAmpUpdateOpenHexfile != null)
                {
                    _btnAmpUpdateOpenHexfile.Click += btnAmpUpdateOpenHexfile_Click;
                }
            }
        }

        /// <summary>
        /// Stop is wired to btnAmpUpdateStopBootload_Click, the counterpart of the bootload start
        /// handler above.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpUpdateStop
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateStop;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateStop != null)
                {
                    _btnAmpUpdateStop.Click -= btnAmpUpdateStopBootload_Click;
                }

                _btnAmpUpdateStop = value;
                if (_btnAmpUpdateStop != null)
                {
                    _btnAmpUpdateStop.Click += btnAmpUpdateStopBootload_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpUpdateReset
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateReset;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateReset != null)
                {
                    _btnAmpUpdateReset.Click -= btnAmpUpdateReset_Click;
                }

                _btnAmpUpdateReset = value;
                if (_btnAmpUpdateReset != null)
                {
                    _btnAmpUpdateReset.Click += btnAmpUpdateReset_Click;
                }
            }
        }

        /// <summary>
        /// The erase, program, query, verify and reset buttons of the update tab each map to a
        /// handler named after the button, unlike start and stop.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpUpdateErase
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateErase;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateErase != null)
                {
                    _btnAmpUpdateErase.Click -= btnAmpUpdateErase_Click;
                }

                _btnAmpUpdateErase = value;
                if (_btnAmpUpdateErase != null)
                {
                    _btnAmpUpdateErase.Click += btnAmpUpdateErase_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpUpdateProgram
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateProgram;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateProgram != null)
                {
                    _btnAmpUpdateProgram.Click -= btnAmpUpdateProgram_Click;
                }

                _btnAmpUpdateProgram = value;
                if (_btnAmpUpdateProgram != null)
                {
                    _btnAmpUpdateProgram.Click += btnAmpUpdateProgram_Click;
                }
            }
        }

        /// <summary>
        /// Unlike the buttons, this check box is wired to CheckedChanged. That event fires on every
        /// change of Checked, including changes made from code, not only on user clicks.
        /// </summary>
        internal System.Windows.Forms.CheckBox cbxAmpStartupState
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _cbxAmpStartupState;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_cbxAmpStartupState != null)
                {
                    _cbxAmpStartupState.CheckedChanged -= cbxAmpStartupState_CheckedChanged;
                }

                _cbxAmpStartupState = value;
                if (_cbxAmpStartupState != null)
                {
                    _cbxAmpStartupState.CheckedChanged += cbxAmpStartupState_CheckedChanged;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpStartupStateGet
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpStartupStateGet;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpStartupStateGet != null)
                {
                    _btnAmpStartupStateGet.Click -= btnAmpStartupStateGet_Click;
                }

                _btnAmpStartupStateGet = value;
                if (_btnAmpStartupStateGet != null)
                {
                    _btnAmpStartupStateGet.Click += btnAmpStartupStateGet_Click;
                }
            }
        }

        /// <summary>
        /// Read and apply for calibration have separate handlers, so reading calibration values and
        /// applying them are independent clicks.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpCalRead
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpCalRead;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpCalRead != null)
                {
                    _btnAmpCalRead.Click -= btnAmpCalRead_Click;
                }

                _btnAmpCalRead = value;
                if (_btnAmpCalRead != null)
                {
                    _btnAmpCalRead.Click += btnAmpCalRead_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpCalApply
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpCalApply;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpCalApply != null)
                {
                    _btnAmpCalApply.Click -= btnAmpCalApply_Click;
                }

                _btnAmpCalApply = value;
                if (_btnAmpCalApply != null)
                {
                    _btnAmpCalApply.Click += btnAmpCalApply_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpUpdateQuery
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateQuery;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateQuery != null)
                {
                    _btnAmpUpdateQuery.Click -= btnAmpUpdateQuery_Click;
                }

                _btnAmpUpdateQuery = value;
                if (_btnAmpUpdateQuery != null)
                {
                    _btnAmpUpdateQuery.Click += btnAmpUpdateQuery_Click;
                }
            }
        }

        /// <summary>
        /// The serial-number text button uses SetSNText, a handler whose name does not end in
        /// _Click.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpSetSNText
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSetSNText;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSetSNText != null)
                {
                    _btnAmpSetSNText.Click -= SetSNText;
                }

                _btnAmpSetSNText = value;
                if (_btnAmpSetSNText != null)
                {
                    _btnAmpSetSNText.Click += SetSNText;
                }
            }
        }

        /// <summary>
        /// Here Paint is wired instead of Click. AutoLeds_Paint therefore runs on every repaint of
        /// this picture box, whether Windows asks for it or code calls Invalidate or Refresh.
        /// </summary>
        internal System.Windows.Forms.PictureBox pbxAmpStatusPicture
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpStatusPicture;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpStatusPicture != null)
                {
                    _pbxAmpStatusPicture.Paint -= AutoLeds_Paint;
                }

                _pbxAmpStatusPicture = value;
                if (_pbxAmpStatusPicture != null)
                {
                    _pbxAmpStatusPicture.Paint += AutoLeds_Paint;
                }
            }
        }

        /// <summary>
        /// Clicking the type button runs AmpType, another handler that does not follow the _Click
        /// naming.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpType
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpType;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpType != null)
                {
                    _btnAmpType.Click -= AmpType;
                }

                _btnAmpType = value;
                if (_btnAmpType != null)
                {
                    _btnAmpType.Click += AmpType;
                }
            }
        }

        /// <summary>
        /// The three GSI buttons (FLoc, Status, FTrip) follow the same swap pattern, each with its
        /// own _Click handler.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpGsiFLoc
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpGsiFLoc;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpGsiFLoc != null)
                {
                    _btnAmpGsiFLoc.Click -= btnAmpGsiFLoc_Click;
                }

                _btnAmpGsiFLoc = value;
                if (_btnAmpGsiFLoc != null)
                {
                    _btnAmpGsiFLoc.Click += btnAmpGsiFLoc_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpGsiStatus
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpGsiStatus;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpGsiStatus != null)
                {
                    _btnAmpGsiStatus.Click -= btnAmpGsiStatus_Click;
                }

                _btnAmpGsiStatus = value;
                if (_btnAmpGsiStatus != null)
                {
                    _btnAmpGsiStatus.Click += btnAmpGsiStatus_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpGsiFTrip
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpGsiFTrip;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpGsiFTrip != null)
                {
                    _btnAmpGsiFTrip.Click -= btnAmpGsiFTrip_Click;
                }

                _btnAmpGsiFTrip = value;
                if (_btnAmpGsiFTrip != null)
                {
                    _btnAmpGsiFTrip.Click += btnAmpGsiFTrip_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnAmpUpdateVerify
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdateVerify;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdateVerify != null)
                {
                    _btnAmpUpdateVerify.Click -= btnAmpUpdateVerify_Click;
                }

                _btnAmpUpdateVerify = value;
                if (_btnAmpUpdateVerify != null)
                {
                    _btnAmpUpdateVerify.Click += btnAmpUpdateVerify_Click;
                }
            }
        }

        /// <summary>
        /// Paint of the GSI panel runs AutoReadAmpGsiUpdate, so that method executes on every
        /// repaint of the panel, not only when a button is pressed.
        /// </summary>
        internal System.Windows.Forms.PictureBox pbxAmpGsiPanel
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpGsiPanel;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpGsiPanel != null)
                {
                    _pbxAmpGsiPanel.Paint -= AutoReadAmpGsiUpdate;
                }

                _pbxAmpGsiPanel = value;
                if (_pbxAmpGsiPanel != null)
                {
                    _pbxAmpGsiPanel.Paint += AutoReadAmpGsiUpdate;
                }
            }
        }

        /// <summary>
        /// Clear-all runs ClearAll directly as its Click handler.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpClearAll
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpClearAll;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpClearAll != null)
                {
                    _btnAmpClearAll.Click -= ClearAll;
                }

                _btnAmpClearAll = value;
                if (_btnAmpClearAll != null)
                {
                    _btnAmpClearAll.Click += ClearAll;
                }
            }
        }

        /// <summary>
        /// The help list, help and internal help buttons each get their own handler: HelpList,
        /// btnHelp_Click and HelpInternal.
        /// </summary>
        internal System.Windows.Forms.Button btnHelpList
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnHelpList;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnHelpList != null)
                {
                    _btnHelpList.Click -= HelpList;
                }

                _btnHelpList = value;
                if (_btnHelpList != null)
                {
                    _btnHelpList.Click += HelpList;
                }
            }
        }

        internal System.Windows.Forms.Button btnHelp
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnHelp;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnHelp != null)
                {
                    _btnHelp.Click -= btnHelp_Click;
                }

                _btnHelp = value;
                if (_btnHelp != null)
                {
                    _btnHelp.Click += btnHelp_Click;
                }
            }
        }

        internal System.Windows.Forms.Button btnHelpInternal
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnHelpInternal;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnHelpInternal != null)
                {
                    _btnHelpInternal.Click -= HelpInternal;
                }

                _btnHelpInternal = value;
                if (_btnHelpInternal != null)
                {
                    _btnHelpInternal.Click += HelpInternal;
                }
            }
        }

        /// <summary>
        /// The main update button is wired to btnAmpUpdate_Click, separate from the update tab's
        /// start button above.
        /// </summary>
        internal System.Windows.Forms.Button btnAmpUpdate
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUpdate;
            }

            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUpdate != null)
                {
                    _btnAmpUpdate.Click -= btnAmpUpdate_Click;
                }

                _btnAmpUpdate = value;
                if (_btnAmpUpdate != null)
                {
                    _btnAmpUpdate.Click += btnAmpUpdate_Click;
                }
            }
        }
        #endregion

        #region "Autogen'ed LED panel and lighting scheme"

        /// <summary>
        /// litbrush (light blue) and unlitbrush (black) are created once with the form and reused
        /// on every paint, instead of being allocated on each Paint event.
        /// </summary>
        private SolidBrush litbrush = new SolidBrush(Color.LightBlue);

        private SolidBrush unlitbrush = new SolidBrush(Color.Black);

        /// <summary>
        /// led_lit1, led_lit2 and led_unlit form an orange-red, papaya-whip and dark-red scheme. It
        /// is separate from the readonly colour pairs declared below.
        /// </summary>
        private SolidBrush led_lit1 = new SolidBrush(Color.OrangeRed);

        private SolidBrush led_lit2 = new SolidBrush(Color.PapayaWhip);

        private SolidBrush led_unlit = new SolidBrush(Color.DarkRed);

        /// <summary>
        /// led_latches and led_current both have 26 entries, so the same index from 0 to 25 is
        /// valid in each. Every entry starts false.
        /// </summary>
        private bool[] led_latches = new bool[26];

        private bool[] led_current = new bool[26];

        /// <summary>
        /// Uses the system window-text brush, so panel text follows the user's Windows colour
        /// scheme.
        /// </summary>
        private Brush paneltxtcol = SystemBrushes.WindowText;

        /// <summary>
        /// DisplayFormatControl makes GDI+ draw Unicode control characters, such as direction
        /// marks, as visible glyphs instead of hiding them in panel text.
        /// </summary>
        private StringFormat paneltxtfmt = new StringFormat(StringFormatFlags.DisplayFormatControl);

        /// <summary>
        /// A black pen one pixel wide for outlines around text, next to a blue pen five pixels wide
        /// for heavier panel lines.
        /// </summary>
        private Pen paneltxtpen = new Pen(Brushes.Black, 1f);

        private Pen panelink = new Pen(Brushes.Blue, 5f);

        /// <summary>
        /// Each colour has a lit1 and a lit2 shade: green-yellow and green, yellow and orange, dark
        /// orange and orange-red, red and dark red, with light gray and gray for unlit. readonly
        /// stops these fields from being replaced, but a brush's own Color property can still be
        /// changed.
        /// </summary>
        private readonly SolidBrush led_gn_lit1 = new SolidBrush(Color.GreenYellow);
        private readonly SolidBrush led_gn_lit2 = new SolidBrush(Color.Green);

        private readonly SolidBrush led_yw_lit1 = new SolidBrush(Color.Yellow);
        private readonly SolidBrush led_yw_lit2 = new SolidBrush(Color.Orange);

        private readonly SolidBrush led_or_lit1 = new SolidBrush(Color.DarkOrange);
        private readonly SolidBrush led_or_lit2 = new SolidBrush(Color.OrangeRed);

        private readonly SolidBrush led_rd_lit1 = new SolidBrush(Color.Red);
        private readonly SolidBrush led_rd_lit2 = new SolidBrush(Color.DarkRed);

        private readonly SolidBrush led_unlit1 = new SolidBrush(Color.LightGray);
        private readonly SolidBrush led_unlit2 = new SolidBrush(Color.Gray);

        /// <summary>
        /// led_dark2 is Gray, the same colour as led_unlit2, while led_dark1 is DarkGray; here the
        /// 2 field is declared before the 1 field.
        /// </summary>
        private readonly SolidBrush led_dark2 = new SolidBrush(Color.Gray);
        private readonly SolidBrush led_dark1 = new SolidBrush(Color.DarkGray);
        #endregion

        /// <summary>
        /// Sees every window message before default processing. Only WM_DEVICECHANGE with one of
        /// the five listed event codes causes extra work. Other device-change codes, and all other
        /// messages, go straight to base.WndProc.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_DEVICECHANGE)
            {
                // The event code arrives in WParam, so each constant is cast to IntPtr for the
                // comparison. One plug or unplug often produces several of these notifications,
                // for example DBT_DEVNODES_CHANGED together with DBT_DEVICEARRIVAL, so
                // UpdateAdaptors can run more than once for a single event.
                if (m.WParam == (IntPtr)DBT_DEVNODES_CHANGED || m.WParam == (IntPtr)DBT_DEVICEARRIVAL
                    || m.WParam == (IntPtr)DBT_DEVICEREMOVEPENDING || m.WParam == (IntPtr)DBT_DEVICEREMOVECOMPLETE
                    || m.WParam == (IntPtr)DBT_CONFIGCHANGED)
                {
                    // The adaptor refresh finishes before upd receives the message. Both run on
                    // the UI thread inside the message loop, so a slow refresh blocks the window
                    // until it returns.
                    UpdateAdaptors();
                    // When upd is null, only the adaptor refresh happens and the message is not
                    // forwarded.
                    if (upd != null)
                        upd.DeviceChange(m);
                }

            }
            // Called whether or not the message was handled above, so the form keeps its default
            // handling of resizing, painting, closing and every other message. Without it the
            // window would stop responding normally.
            base.WndProc(ref m);

        }
    }
}
