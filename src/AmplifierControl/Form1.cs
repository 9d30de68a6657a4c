/*
 * Windows Forms front end for an amplifier that talks over GPIB or serial; this part of the form
 * holds the designer-created controls, the constants for the Windows device-change message, and
 * the state shared by its other parts: the auto-query list and worker threads, the amplifier and
 * updater objects, and the brushes and rectangles that draw a simulated front panel. Dispose frees
 * the designer container first, then the form's own resources, and leaves base cleanup in a
 * finally block.
 */
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace AmplifierControl
{
    /// <summary>
    /// Main form for the Amplifier Control application.  Provides GPIB and Serial
    /// interface connectivity, command / query buttons, automatic polling, panel
    /// simulation, calibration, internal diagnostics and code‑update tabs.
    /// </summary>
    public partial class Form1 : Form
    {
        #region Designer Controls

        /// <summary>
        /// Container that the designer gives to components it creates, so that Dispose can release
        /// them together; it stays null until something assigns it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        internal GroupBox gbxAmpInterface;
        private Button _btnAmpSDC;
        private Button _btnAmpIFC;
        internal TextBox tbxAmpStatus;
        /// <summary>
        /// Written out in full because both System.Windows.Forms and System.Threading are imported,
        /// which makes a bare Timer ambiguous; the Forms timer raises Tick on the UI thread, so its
        /// handlers can touch controls directly.
        /// </summary>
        private System.Windows.Forms.Timer _tmrStatus;
        private ListBox _lbxAmpDevice;
        private Button _btnAmpScan;
        internal SaveFileDialog LogSaveFileDialog;
        internal System.Windows.Forms.Timer tmrLogUpdate;
        private TabControl _tcAmpMode;
        internal TabPage tabAmpManual;
        internal GroupBox GroupBox5;
        private Button _btnAmpOper;
        private Button _btnAmpSupplyC;
        private Button _btnAmpSupplyB;
        private Button _btnAmpSupplyA;
        private Button _btnAmpTemp;
        internal Button btnAmpParallelPoll;
        private Button _btnAmpSerialPoll;
        private Button _btnAmpInterlock;
        private Button _btnAmpFault;
        private Button _btnAmpReflected;
        private Button _btnAmpPower;
        private Button _btnAmpMute;
        private Button _btnAmpUnmute;
        private Button _btnAmpRuntime;
        private Button _btnAmpUptime;
        private Button _btnAmpIdentify;
        internal GroupBox GroupBox6;
        internal TextBox tbxAmpResponse;
        internal TabPage tabAmpAuto;
        private Button _btnAmpStandby;
        internal TextBox tbxAmpTemperature;
        internal Label Label38;
        internal CheckBox cbxAmpOperate;
        internal CheckBox cbxAmpInterlock;
        internal CheckBox cbxAmpFault;
        internal Label lblAmpSerPoll;
        internal TextBox tbxAmpSerPoll;
        internal Label Label43;
        internal Label Label44;
        private NumericUpDown _nudAmpUpdateTime;
        internal TextBox tbxAmpReflected;
        internal Label lblAmpReflected;
        internal TextBox tbxAmpPower;
        internal Label lblAmpPower;
        internal TextBox tbxAmpRuntime;
        internal Label Label47;
        internal TextBox tbxAmpUptime;
        internal Label Label48;
        internal Label Label49;
        internal TextBox tbxAmpIdentify;
        internal CheckBox cbxAmpWaitSRQ;
        internal TabPage tabAmpDebug;
        internal TextBox tbxAmpList;
        private Button _btnAmpList;
        internal TabPage tabAmpInternal;
        internal GroupBox GroupBox7;
        internal TextBox tbxAmpInternalResponse;
        internal GroupBox gbxInternal;
        internal TextBox tbxAmpSetModel;
        internal TextBox tbxAmpSetMnuf;
        private Button _btnAmpSetModel;
        private Button _btnAmpSetManuf;
        internal NumericUpDown nudAmpSerialNumber;
        private Button _btnAmpClearTime;
        private Button _btnAmpSetSN;
        private Button _btnAmpLockedGet;
        private Button _btnAmpUnlock;
        private Button _btnAmpLock;
        private CheckBox _cbxAmpLocked;
        private TabPage _tabAmpPanel;
        private PictureBox _pbxAmpDisplay;
        private Button _btnAmpPanel4;
        private Button _btnAmpPanel3;
        private Button _btnAmpPanel2;
        private Button _btnAmpPanel1;
        private PictureBox _pbxAmpButton;
        private PictureBox _pbxAmpLocalLockout;
        private PictureBox _pbxAmpFault;
        internal Label Label34;
        internal Label Label33;
        internal Label lblAmpInterlock;
        private PictureBox _pbxAmpInterlock;
        private TextBox _tbxAmpManualCustom;
        private Button _btnAmpManualCustom;
        internal CheckBox cbxAmpAutoErrorBehaviour;
        private Button _btnAmpStandby2;
        private Button _btnAmpDemoCheck;
        private Button _btnAmpDemoOn;
        private Button _btnAmpDemoOff;
        private Button _btnAmpClearTemp;
        internal TabPage tabAmpUpdate;
        private Button _btnAmpUpdateStart;
        private Button _btnAmpUpdateOpenHexfile;
        private Button _btnAmpUpdateStop;
        internal ListBox lbxAmpUpdateListbox;
        internal ProgressBar progbarAmpUpdate;
        private Button _btnAmpUpdateReset;
        private Button _btnAmpUpdateErase;
        private Button _btnAmpUpdateProgram;
        private CheckBox _cbxAmpStartupState;
        private Button _btnAmpStartupStateGet;
        internal TabPage tabAmpCalibrate;
        internal GroupBox GroupBox8;
        private Button _btnAmpCalRead;
        internal NumericUpDown nudAmpCooltime;
        private Button _btnAmpCalApply;
        internal NumericUpDown nudAmpScaleFwd;
        internal NumericUpDown nudAmpScaleRef;
        internal Label lblAmpCal7;
        internal Label lblAmpCal3;
        internal Label lblAmpCal1;
        internal GroupBox GroupBox9;
        internal TextBox tbxAmpCalibrateResponse;
        internal Label lblAmpCal5_2;
        internal Label lblAmpCal7_2;
        internal NumericUpDown nudAmpOutputLimit;
        internal Label lblAmpCal5;
        internal Label lblAmpCal6_2;
        internal NumericUpDown nudAmpTempLimit;
        internal Label lblAmpCal6;
        private Button _btnAmpUpdateQuery;
        internal TextBox txtAmpSerialNumberText;
        private Button _btnAmpSetSNText;
        private PictureBox _pbxAmpStatusPicture;
        private Button _btnAmpType;
        private Button _btnAmpGsiFLoc;
        private Button _btnAmpGsiStatus;
        private Button _btnAmpGsiFTrip;
        internal Button btnAmpGsiCurrent;
        internal TextBox tbxAmpCustomAuto;
        internal TextBox tbxAmpCustomAutoQuery;
        internal Label lblAmpCal4;
        internal Label lblAmpCal2;
        private Button _btnAmpUpdateVerify;
        private PictureBox _pbxAmpGsiPanel;
        internal TextBox tbxAmpErrorCount;
        internal Label Label35;
        internal CheckBox cbxAmpGpibMode;
        private Button _btnAmpClearAll;
        private Button _btnHelpList;
        private Button _btnHelp;
        private Button _btnHelpInternal;
        private Button _btnAmpUpdate;
        internal NumericUpDown nudAmpScaleFwd2;
        internal NumericUpDown nudAmpFanTemp;
        internal Label label1;
        internal Label label2;
        internal NumericUpDown nudAmpScaleRef2;
        private TabPage tabAbout;
        private Label lblAboutVersion;
        private Label lblVersionLabel;
        private Label lblAboutCompanyLabel;
        private Label lblAboutProduct;
        private Label lblAboutProductLabel;
        private Label lblAboutCompany;
        private Label lblAboutDate;
        private Label lblAboutDateLabel;

        #endregion

        #region Constants

        /// <summary>
        /// Windows message sent to top-level windows when device or hardware configuration changes;
        /// the DBT_ values below are the standard event codes carried in its wParam.
        /// </summary>
        private const uint WM_DEVICECHANGE = 0x0219;   // 537
        /// <summary>
        /// A device, such as a USB-GPIB or USB-serial adapter, has been inserted and is ready for
        /// use.
        /// </summary>
        private const uint DBT_DEVICEARRIVAL = 0x8000;
        /// <summary>
        /// Removal has been requested but not yet completed.
        /// </summary>
        private const uint DBT_DEVICEREMOVEPENDING = 0x8003;
        /// <summary>
        /// The device is gone, so any open handle to it should be treated as invalid.
        /// </summary>
        private const uint DBT_DEVICEREMOVECOMPLETE = 0x8004;
        /// <summary>
        /// Sent when a device node is added or removed, usually with no device-specific data
        /// attached.
        /// </summary>
        private const uint DBT_DEVNODES_CHANGED = 0x0007;
        /// <summary>
        /// The current hardware configuration has changed.
        /// </summary>
        private const uint DBT_CONFIGCHANGED = 0x0018;

        #endregion

        #region Fields

        /// <summary>
        /// Generic list of Query items; it has no initializer, so it is null until code assigns it.
        /// </summary>
        private System.Collections.Generic.List<Query> autoQueries;
        /// <summary>
        /// Background worker thread, null until created; WinForms controls belong to the thread
        /// that created them, so any work here that updates the form must go through Invoke or
        /// BeginInvoke.
        /// </summary>
        private Thread AutoThread;
        /// <summary>
        /// Second worker thread, under the same rule about reaching controls only through Invoke or
        /// BeginInvoke.
        /// </summary>
        private Thread TestThread;

        /// <summary>
        /// Updater and amplifier objects shared across the form's tabs; both fields start out null.
        /// </summary>
        private Sydelin.Updater upd;
        private Sydelin.Amplifier amp;

        /// <summary>
        /// Current amplifier mode as an AmpModeEnum value; it starts at the enum's zero value.
        /// </summary>
        private AmpModeEnum AmpMode;

        // Panel simulation resources
        private Rectangle[] litpixels;
        /// <summary>
        /// Filled rectangles for simulated display pixels, drawn with a lit or an unlit look.
        /// </summary>
        private Rectangle[] unlitpixels;
        /// <summary>
        /// Three separate bounds for drawing the simulated panel button, one for each of the outer,
        /// middle and inner outlines.
        /// </summary>
        private Rectangle button_bound_out;
        private Rectangle button_bound_mid;
        private Rectangle button_bound_in;
        /// <summary>
        /// Brushes for the simulated button: lit and unlit fills and a metal surround.
        /// </summary>
        private Brush button_litbrush;
        private Brush button_unlitbrush;
        private Brush button_metal;
        /// <summary>
        /// Whether the simulated button is currently drawn as lit; false by default.
        /// </summary>
        private bool button_lit;

        // Panel information
        private string panelmanuf;
        /// <summary>
        /// Manufacturer and model strings shown on the simulated panel; both are null until
        /// assigned.
        /// </summary>
        private string panelmodel;
        /// <summary>
        /// LED state of the simulated panel, held in the Amplifier's nested Leds type.
        /// </summary>
        private Sydelin.Amplifier.Leds leds;
        /// <summary>
        /// Drawing bounds for the simulated LED indicators.
        /// </summary>
        private Rectangle led_bound;
        private Rectangle led_bound1;

        #endregion

        #region Lifecycle

        /// <summary>
        /// Releases the designer components and the form's own resources.
        /// </summary>
        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            // The try/finally makes sure base.Dispose still runs and releases the window handle
            // even if freeing the components or FormDispose throws.
            try
            {
                // The null check guards against the container never having been assigned.
                if (disposing && components != null)
                {
                    components.Dispose();
                }

                // Managed cleanup runs only on an explicit Dispose; when the finalizer calls this
                // method, disposing is false, and other managed objects may already have been
                // finalized.
                if (disposing)
                    FormDispose();
            }
            finally
            {
                // Runs last, after the form's own cleanup, so that the Form base class frees the
                // handle and child controls whatever happened above.
                base.Dispose(disposing);
            }
        }

        #endregion
    }
}
