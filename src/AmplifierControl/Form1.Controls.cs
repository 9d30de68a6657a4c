/*
 * Exposes each event-bearing control of the form through a property whose setter moves the
 * control's event handler along with the control. Every setter keeps one order: detach the handler
 * from the control it currently holds, store the new control, then attach the handler to it,
 * skipping either step when the reference is null. InitializeComponent in the designer part
 * assigns these properties with new controls, so those assignments are when the handlers get
 * wired; writing a backing field directly would skip the wiring. Both accessors are marked
 * Synchronized, which for instance members locks on the form object itself, so a read waits while
 * a swap is in progress.
 */
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using NationalInstruments.NI4882;

namespace AmplifierControl
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Clicks on the "Device Clear" button run AmpSDC. The first assignment, made in
        /// InitializeComponent, finds no earlier button, so it only attaches.
        /// </summary>
        internal Button btnAmpSDC
        {
            // Synchronized on an instance accessor takes the lock on this form, the same lock
            // every other accessor in this file takes. Any other code that locks on the form will
            // therefore contend with these getters and setters.
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSDC;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                // On the first assignment the field is still null, so nothing is detached. Later
                // assignments detach from the button being replaced, so it stops calling AmpSDC.
                if (_btnAmpSDC != null)
                {
                    // Removing before reassigning also keeps the count right when the same button
                    // is assigned twice. The -= drops the one existing subscription and the +=
                    // below adds it back, so a click still runs AmpSDC once, not twice.
                    _btnAmpSDC.Click -= AmpSDC;
                }

                // Null is an accepted value. The old button is unhooked above, and the null check
                // below then skips attaching, which leaves the property null and no button wired.
                _btnAmpSDC = value;
                if (_btnAmpSDC != null)
                {
                    _btnAmpSDC.Click += AmpSDC;
                }
            }
        }

        /// <summary>
        /// Same pattern for the "Interface Clear" button, whose Click runs AmpIFC.
        /// </summary>
        internal Button btnAmpIFC
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpIFC;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpIFC != null)
                {
                    _btnAmpIFC.Click -= AmpIFC;
                }

                _btnAmpIFC = value;
                if (_btnAmpIFC != null)
                {
                    _btnAmpIFC.Click += AmpIFC;
                }
            }
        }

        /// <summary>
        /// The status timer raises Tick on the UI thread, and each tick runs tmrStatus_Tick.
        /// InitializeComponent creates it with the form's components container.
        /// </summary>
        internal Timer tmrStatus
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _tmrStatus;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_tmrStatus != null)
                {
                    // Unhooking the replaced timer means it no longer calls tmrStatus_Tick, even
                    // if it is still enabled.
                    _tmrStatus.Tick -= tmrStatus_Tick;
                }

                _tmrStatus = value;
                if (_tmrStatus != null)
                {
                    _tmrStatus.Tick += tmrStatus_Tick;
                }
            }
        }

        /// <summary>
        /// SelectedIndexChanged is raised both by a user's selection and by code that sets the
        /// selected index. AmpChangeDevice therefore also runs when the program itself changes the
        /// selection in the device list.
        /// </summary>
        internal ListBox lbxAmpDevice
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _lbxAmpDevice;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_lbxAmpDevice != null)
                {
                    _lbxAmpDevice.SelectedIndexChanged -= AmpChangeDevice;
                }

                _lbxAmpDevice = value;
                if (_lbxAmpDevice != null)
                {
                    _lbxAmpDevice.SelectedIndexChanged += AmpChangeDevice;
                }
            }
        }

        /// <summary>
        /// The "Scan" button's Click runs UpdateAdaptors, which is separate from the device list's
        /// own AmpChangeDevice handler.
        /// </summary>
        internal Button btnAmpScan
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpScan;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpScan != null)
                {
                    _btnAmpScan.Click -= UpdateAdaptors;
                }

                _btnAmpScan = value;
                if (_btnAmpScan != null)
                {
                    _btnAmpScan.Click += UpdateAdaptors;
                }
            }
        }

        /// <summary>
        /// AmpModeChanged runs whenever a different tab is selected. InitializeComponent adds eight
        /// pages to this control: Front Panel, Manual, Internal, Calibrate, Auto, Debug, Update and
        /// About. Because the handler is attached when InitializeComponent assigns the control, it
        /// is already in place by the time the pages are added.
        /// </summary>
        internal TabControl tcAmpMode
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _tcAmpMode;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_tcAmpMode != null)
                {
                    _tcAmpMode.SelectedIndexChanged -= AmpModeChanged;
                }

                _tcAmpMode = value;
                if (_tcAmpMode != null)
                {
                    _tcAmpMode.SelectedIndexChanged += AmpModeChanged;
                }
            }
        }

        /// <summary>
        /// The "Operate?" query button on the Manual tab; its Click runs btnOper_Click.
        /// </summary>
        internal Button btnAmpOper
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpOper;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpOper != null)
                {
                    _btnAmpOper.Click -= btnOper_Click;
                }

                _btnAmpOper = value;
                if (_btnAmpOper != null)
                {
                    _btnAmpOper.Click += btnOper_Click;
                }
            }
        }

        /// <summary>
        /// Each of the three supply buttons gets its own handler rather than a shared one. This one
        /// runs btnSupplyC_Click.
        /// </summary>
        internal Button btnAmpSupplyC
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSupplyC;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSupplyC != null)
                {
                    _btnAmpSupplyC.Click -= btnSupplyC_Click;
                }

                _btnAmpSupplyC = value;
                if (_btnAmpSupplyC != null)
                {
                    _btnAmpSupplyC.Click += btnSupplyC_Click;
                }
            }
        }

        /// <summary>
        /// The "Supply B?" button's Click runs btnSupplyB_Click.
        /// </summary>
        internal Button btnAmpSupplyB
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSupplyB;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSupplyB != null)
                {
                    _btnAmpSupplyB.Click -= btnSupplyB_Click;
                }

                _btnAmpSupplyB = value;
                if (_btnAmpSupplyB != null)
                {
                    _btnAmpSupplyB.Click += btnSupplyB_Click;
                }
            }
        }

        /// <summary>
        /// The "Supply A?" button's Click runs btnSupplyA_Click.
        /// </summary>
        internal Button btnAmpSupplyA
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSupplyA;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSupplyA != null)
                {
                    _btnAmpSupplyA.Click -= btnSupplyA_Click;
                }

                _btnAmpSupplyA = value;
                if (_btnAmpSupplyA != null)
                {
                    _btnAmpSupplyA.Click += btnSupplyA_Click;
                }
            }
        }

        /// <summary>
        /// The "Temperature?" button's Click runs AmpTemp.
        /// </summary>
        internal Button btnAmpTemp
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpTemp;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpTemp != null)
                {
                    _btnAmpTemp.Click -= AmpTemp;
                }

                _btnAmpTemp = value;
                if (_btnAmpTemp != null)
                {
                    _btnAmpTemp.Click += AmpTemp;
                }
            }
        }

        /// <summary>
        /// The "Serial Poll" button's Click runs AmpSerPoll.
        /// </summary>
        internal Button btnAmpSerialPoll
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSerialPoll;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSerialPoll != null)
                {
                    _btnAmpSerialPoll.Click -= AmpSerPoll;
                }

                _btnAmpSerialPoll = value;
                if (_btnAmpSerialPoll != null)
                {
                    _btnAmpSerialPoll.Click += AmpSerPoll;
                }
            }
        }

        /// <summary>
        /// The "Interlock?" button's Click runs btnInterlock_Click.
        /// </summary>
        internal Button btnAmpInterlock
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpInterlock;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpInterlock != null)
                {
                    _btnAmpInterlock.Click -= btnInterlock_Click;
                }

                _btnAmpInterlock = value;
                if (_btnAmpInterlock != null)
                {
                    _btnAmpInterlock.Click += btnInterlock_Click;
                }
            }
        }

        /// <summary>
        /// The "Fault?" button's Click runs btnFault_Click.
        /// </summary>
        internal Button btnAmpFault
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpFault;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpFault != null)
                {
                    _btnAmpFault.Click -= btnFault_Click;
                }

                _btnAmpFault = value;
                if (_btnAmpFault != null)
                {
                    _btnAmpFault.Click += btnFault_Click;
                }
            }
        }

        /// <summary>
        /// The "Reflected?" button's Click runs btnReflected_Click.
        /// </summary>
        internal Button btnAmpReflected
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpReflected;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpReflected != null)
                {
                    _btnAmpReflected.Click -= btnReflected_Click;
                }

                _btnAmpReflected = value;
                if (_btnAmpReflected != null)
                {
                    _btnAmpReflected.Click += btnReflected_Click;
                }
            }
        }

        /// <summary>
        /// The "Power?" button's Click runs btnPower_Click.
        /// </summary>
        internal Button btnAmpPower
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpPower;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpPower != null)
                {
                    _btnAmpPower.Click -= btnPower_Click;
                }

                _btnAmpPower = value;
                if (_btnAmpPower != null)
                {
                    _btnAmpPower.Click += btnPower_Click;
                }
            }
        }

        /// <summary>
        /// The "Mute" button's Click runs btnMute_Click.
        /// </summary>
        internal Button btnAmpMute
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpMute;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpMute != null)
                {
                    _btnAmpMute.Click -= btnMute_Click;
                }

                _btnAmpMute = value;
                if (_btnAmpMute != null)
                {
                    _btnAmpMute.Click += btnMute_Click;
                }
            }
        }

        /// <summary>
        /// The designer labels this button "UnMute", but its Click runs btnOperate_Click. When
        /// tracing what the button does, look up that handler name, not one derived from the
        /// property name.
        /// </summary>
        internal Button btnAmpUnmute
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUnmute;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUnmute != null)
                {
                    _btnAmpUnmute.Click -= btnOperate_Click;
                }

                _btnAmpUnmute = value;
                if (_btnAmpUnmute != null)
                {
                    _btnAmpUnmute.Click += btnOperate_Click;
                }
            }
        }

        /// <summary>
        /// The "RunTime?" button's Click runs AmpRuntime.
        /// </summary>
        internal Button btnAmpRuntime
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpRuntime;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpRuntime != null)
                {
                    _btnAmpRuntime.Click -= AmpRuntime;
                }

                _btnAmpRuntime = value;
                if (_btnAmpRuntime != null)
                {
                    _btnAmpRuntime.Click += AmpRuntime;
                }
            }
        }

        /// <summary>
        /// The "UpTime?" button's Click runs AmpUptime.
        /// </summary>
        internal Button btnAmpUptime
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUptime;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUptime != null)
                {
                    _btnAmpUptime.Click -= AmpUptime;
                }

                _btnAmpUptime = value;
                if (_btnAmpUptime != null)
                {
                    _btnAmpUptime.Click += AmpUptime;
                }
            }
        }

        /// <summary>
        /// The "IDeNtify?" button's Click runs AmpIdentify.
        /// </summary>
        internal Button btnAmpIdentify
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpIdentify;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpIdentify != null)
                {
                    _btnAmpIdentify.Click -= AmpIdentify;
                }

                _btnAmpIdentify = value;
                if (_btnAmpIdentify != null)
                {
                    _btnAmpIdentify.Click += AmpIdentify;
                }
            }
        }

        /// <summary>
        /// This is the Standby button on the Auto tab; its Click runs btnStandby_Click.
        /// </summary>
        internal Button btnAmpStandby
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpStandby;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpStandby != null)
                {
                    _btnAmpStandby.Click -= btnStandby_Click;
                }

                _btnAmpStandby = value;
                if (_btnAmpStandby != null)
                {
                    _btnAmpStandby.Click += btnStandby_Click;
                }
            }
        }

        /// <summary>
        /// AutoUpdateRateChanged runs on ValueChanged, which is raised both by the user and by code
        /// that sets Value. The designer gives this box steps of 100 up to 10000, labelled
        /// milliseconds, and leaves Minimum at its default of 0.
        /// </summary>
        internal NumericUpDown nudAmpUpdateTime
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _nudAmpUpdateTime;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_nudAmpUpdateTime != null)
                {
                    // Detaching first stops a replaced NumericUpDown from still changing the
                    // update rate through AutoUpdateRateChanged.
                    _nudAmpUpdateTime.ValueChanged -= AutoUpdateRateChanged;
                }

                _nudAmpUpdateTime = value;
                if (_nudAmpUpdateTime != null)
                {
                    _nudAmpUpdateTime.ValueChanged += AutoUpdateRateChanged;
                }
            }
        }

        /// <summary>
        /// The "List Values" button on the Debug tab; its Click runs ListTypes.
        /// </summary>
        internal Button btnAmpList
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpList;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpList != null)
                {
                    _btnAmpList.Click -= ListTypes;
                }

                _btnAmpList = value;
                if (_btnAmpList != null)
                {
                    _btnAmpList.Click += ListTypes;
                }
            }
        }

        /// <summary>
        /// The "Set Model" button's Click runs AmpSetModel. The text box beside it starts with a
        /// model string from the designer.
        /// </summary>
        internal Button btnAmpSetModel
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSetModel;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSetModel != null)
                {
                    _btnAmpSetModel.Click -= AmpSetModel;
                }

                _btnAmpSetModel = value;
                if (_btnAmpSetModel != null)
                {
                    _btnAmpSetModel.Click += AmpSetModel;
                }
            }
        }

        /// <summary>
        /// The "Set Manufacturer" button's Click runs AmpSetManuf.
        /// </summary>
        internal Button btnAmpSetManuf
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSetManuf;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSetManuf != null)
                {
                    _btnAmpSetManuf.Click -= AmpSetManuf;
                }

                _btnAmpSetManuf = value;
                if (_btnAmpSetManuf != null)
                {
                    _btnAmpSetManuf.Click += AmpSetManuf;
                }
            }
        }

        /// <summary>
        /// The "Clear Cumulative Time" button's Click runs ClearTime.
        /// </summary>
        internal Button btnAmpClearTime
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpClearTime;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpClearTime != null)
                {
                    _btnAmpClearTime.Click -= ClearTime;
                }

                _btnAmpClearTime = value;
                if (_btnAmpClearTime != null)
                {
                    _btnAmpClearTime.Click += ClearTime;
                }
            }
        }

        /// <summary>
        /// The "Set Serial Number" button's Click runs SetSN. The NumericUpDown next to it is
        /// limited to 40000 through 199999 and starts at 100001.
        /// </summary>
        internal Button btnAmpSetSN
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpSetSN;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpSetSN != null)
                {
                    _btnAmpSetSN.Click -= SetSN;
                }

                _btnAmpSetSN = value;
                if (_btnAmpSetSN != null)
                {
                    _btnAmpSetSN.Click += SetSN;
                }
            }
        }

        /// <summary>
        /// The "Locked?" query button's Click runs AmpLockedGet.
        /// </summary>
        internal Button btnAmpLockedGet
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpLockedGet;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpLockedGet != null)
                {
                    _btnAmpLockedGet.Click -= AmpLockedGet;
                }

                _btnAmpLockedGet = value;
                if (_btnAmpLockedGet != null)
                {
                    _btnAmpLockedGet.Click += AmpLockedGet;
                }
            }
        }

        /// <summary>
        /// The "Unlock" button's Click runs btnAmpUnlock_Click.
        /// </summary>
        internal Button btnAmpUnlock
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpUnlock;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpUnlock != null)
                {
                    _btnAmpUnlock.Click -= btnAmpUnlock_Click;
                }

                _btnAmpUnlock = value;
                if (_btnAmpUnlock != null)
                {
                    _btnAmpUnlock.Click += btnAmpUnlock_Click;
                }
            }
        }

        /// <summary>
        /// The "Lock" button's Click runs btnAmpLock_Click. Lock, Unlock and Locked? sit in one
        /// row, at x = 123, 204 and 284.
        /// </summary>
        internal Button btnAmpLock
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpLock;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpLock != null)
                {
                    _btnAmpLock.Click -= btnAmpLock_Click;
                }

                _btnAmpLock = value;
                if (_btnAmpLock != null)
                {
                    _btnAmpLock.Click += btnAmpLock_Click;
                }
            }
        }

        /// <summary>
        /// CheckedChanged is raised whenever Checked changes, whether the user clicked the box or
        /// code set it. Any code that updates this Auto-tab box also runs
        /// cbxAmpLocked_CheckedChanged.
        /// </summary>
        internal CheckBox cbxAmpLocked
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _cbxAmpLocked;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_cbxAmpLocked != null)
                {
                    // The replaced check box must be unhooked, or toggling it would still call
                    // cbxAmpLocked_CheckedChanged.
                    _cbxAmpLocked.CheckedChanged -= cbxAmpLocked_CheckedChanged;
                }

                _cbxAmpLocked = value;
                if (_cbxAmpLocked != null)
                {
                    _cbxAmpLocked.CheckedChanged += cbxAmpLocked_CheckedChanged;
                }
            }
        }

        /// <summary>
        /// FrontPanel_Paint runs each time the Front Panel page, or part of it, is invalidated and
        /// redrawn, not only once at startup.
        /// </summary>
        internal TabPage tabAmpPanel
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _tabAmpPanel;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_tabAmpPanel != null)
                {
                    _tabAmpPanel.Paint -= FrontPanel_Paint;
                }

                _tabAmpPanel = value;
                if (_tabAmpPanel != null)
                {
                    _tabAmpPanel.Paint += FrontPanel_Paint;
                }
            }
        }

        /// <summary>
        /// FrontPanelDisplay_Paint draws this 256 by 64 box. The designer places it at (100, 74),
        /// the same point as pbxAmpGsiPanel, so the two overlap.
        /// </summary>
        internal PictureBox pbxAmpDisplay
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpDisplay;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpDisplay != null)
                {
                    _pbxAmpDisplay.Paint -= FrontPanelDisplay_Paint;
                }

                _pbxAmpDisplay = value;
                if (_pbxAmpDisplay != null)
                {
                    _pbxAmpDisplay.Paint += FrontPanelDisplay_Paint;
                }
            }
        }

        /// <summary>
        /// The four panel buttons are 64 pixels wide, at x = 100, 164, 228 and 292. They therefore
        /// span x = 100 to 356, the same width as the display above them (100 + 256). This one runs
        /// bntAmpPanel4_Click.
        /// </summary>
        internal Button btnAmpPanel4
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpPanel4;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpPanel4 != null)
                {
                    _btnAmpPanel4.Click -= bntAmpPanel4_Click;
                }

                _btnAmpPanel4 = value;
                if (_btnAmpPanel4 != null)
                {
                    _btnAmpPanel4.Click += bntAmpPanel4_Click;
                }
            }
        }

        /// <summary>
        /// Handler names must match the methods exactly. Panels 2 to 4 use the bntAmpPanelN_Click
        /// spelling.
        /// </summary>
        internal Button btnAmpPanel3
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpPanel3;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpPanel3 != null)
                {
                    _btnAmpPanel3.Click -= bntAmpPanel3_Click;
                }

                _btnAmpPanel3 = value;
                if (_btnAmpPanel3 != null)
                {
                    _btnAmpPanel3.Click += bntAmpPanel3_Click;
                }
            }
        }

        /// <summary>
        /// The second panel button's Click runs bntAmpPanel2_Click.
        /// </summary>
        internal Button btnAmpPanel2
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpPanel2;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpPanel2 != null)
                {
                    _btnAmpPanel2.Click -= bntAmpPanel2_Click;
                }

                _btnAmpPanel2 = value;
                if (_btnAmpPanel2 != null)
                {
                    _btnAmpPanel2.Click += bntAmpPanel2_Click;
                }
            }
        }

        /// <summary>
        /// The first panel button's handler is spelled btnAmpPanel1_Click, unlike the other three.
        /// </summary>
        internal Button btnAmpPanel1
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _btnAmpPanel1;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_btnAmpPanel1 != null)
                {
                    _btnAmpPanel1.Click -= btnAmpPanel1_Click;
                }

                _btnAmpPanel1 = value;
                if (_btnAmpPanel1 != null)
                {
                    _btnAmpPanel1.Click += btnAmpPanel1_Click;
                }
            }
        }

        /// <summary>
        /// This PictureBox carries two handlers, FrontPanelButton_Paint and FrontPanelButton_Click.
        /// Both are detached before the swap and both attached after, so drawing and clicking
        /// always move to the new control together.
        /// </summary>
        internal PictureBox pbxAmpButton
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpButton;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpButton != null)
                {
                    _pbxAmpButton.Paint -= FrontPanelButton_Paint;
                    // Click is removed in the same step as Paint. Otherwise a replaced picture box
                    // would keep responding to clicks after it stopped being drawn.
                    _pbxAmpButton.Click -= FrontPanelButton_Click;
                }

                _pbxAmpButton = value;
                if (_pbxAmpButton != null)
                {
                    _pbxAmpButton.Paint += FrontPanelButton_Paint;
                    // Paint is attached before Click, mirroring the removal order above.
                    _pbxAmpButton.Click += FrontPanelButton_Click;
                }
            }
        }

        /// <summary>
        /// The 15 by 15 Local Lockout indicator on the Front Panel page is drawn by
        /// FrontPanelLocalLockout_Paint.
        /// </summary>
        internal PictureBox pbxAmpLocalLockout
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpLocalLockout;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpLocalLockout != null)
                {
                    _pbxAmpLocalLockout.Paint -= FrontPanelLocalLockout_Paint;
                }

                _pbxAmpLocalLockout = value;
                if (_pbxAmpLocalLockout != null)
                {
                    _pbxAmpLocalLockout.Paint += FrontPanelLocalLockout_Paint;
                }
            }
        }

        /// <summary>
        /// The 15 by 15 Fault indicator at (364, 74) is drawn by FrontPanelFault_Paint.
        /// </summary>
        internal PictureBox pbxAmpFault
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpFault;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpFault != null)
                {
                    _pbxAmpFault.Paint -= FrontPanelFault_Paint;
                }

                _pbxAmpFault = value;
                if (_pbxAmpFault != null)
                {
                    _pbxAmpFault.Paint += FrontPanelFault_Paint;
                }
            }
        }

        /// <summary>
        /// The 15 by 15 Interlock indicator at (364, 97) is drawn by FrontPanelInterlock_Paint.
        /// </summary>
        internal PictureBox pbxAmpInterlock
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _pbxAmpInterlock;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_pbxAmpInterlock != null)
                {
                    _pbxAmpInterlock.Paint -= FrontPanelInterlock_Paint;
                }

                _pbxAmpInterlock = value;
                if (_pbxAmpInterlock != null)
                {
                    _pbxAmpInterlock.Paint += FrontPanelInterlock_Paint;
                }
            }
        }

        /// <summary>
        /// KeyPress is raised for each character key typed into the custom command box, before the
        /// text changes. That lets tbxAmpManualCustom_KeyPress act on a key, such as Enter, or mark
        /// it handled.
        /// </summary>
        internal TextBox tbxAmpManualCustom
        {
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            get
            {
                return _tbxAmpManualCustom;
            }
            [MethodImplAttribute(MethodImplOptions.Synchronized)]
            set
            {
                if (_tbxAmpManualCustom != null)
                {
                    // Unhooking the replaced text box stops its keystrokes from still reaching
                    // tbxAmpManualCustom_KeyPress.
                    _tbxAmpManualCustom.KeyPress -= tbxAmpManualCustom_KeyPress;
                }

                _tbxAmpManualCustom = value;
                if (_tbxAmpManualCustom != null)
                {
                    _tbxAmpManualCustom.KeyPress += tbxAmpManualCustom_KeyPress;
                }
            }
        }
    }
}
