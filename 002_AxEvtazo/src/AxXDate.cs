/*
 * Wraps a COM date control, identified by its class id, as a Windows Forms control. AxHost creates
 * the COM instance, AttachInterfaces then stores its typed interface in ocx, and CreateSink
 * connects an event sink that is given a reference to this wrapper. Every forwarding property and
 * method reads ocx and throws InvalidActiveXStateException while it is still null, for example
 * before the COM instance exists or after attaching failed. The internal Raise methods at the end
 * pass incoming events on to whatever .NET handlers are subscribed.
 */
namespace AxEvtazo {
    using AxEvtazo;
    using System;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Windows.Forms;
    
    /// <summary> 
    /// 用于表示 ActiveX 控件的包装。
    /// </summary>
    [DesignTimeVisibleAttribute(true)]
    [DefaultEventAttribute("ClickEvent")]
    [AxHost.ClsidAttribute("{dd3c01a7-dd21-4f00-9706-31693f9a193b}")]
    public class AxXDate : AxHost {
        /// <summary>
        /// Typed view of the COM instance. It is null until AttachInterfaces succeeds, and every
        /// forwarding member checks it before use.
        /// </summary>
        private Evtazo._XDate ocx;
        /// <summary>
        /// Sink object registered with the COM connection point. It is constructed with a reference
        /// back to this wrapper.
        /// </summary>
        private AxXDateEventMulticaster eventMulticaster;
        /// <summary>
        /// Handle of the connection-point registration, kept so DetachSink can disconnect the sink
        /// later. It stays null if CreateSink failed before assigning it.
        /// </summary>
        private AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Passes the same class id as the ClsidAttribute, so AxHost knows which COM class to
        /// instantiate.
        /// </summary>
        public AxXDate() : 
                base("dd3c01a7-dd21-4f00-9706-31693f9a193b") {
        }

        /// <summary>
        /// Read-only. It returns the COM object's TextControl untyped, as object, and is hidden
        /// from both the property grid and designer serialization.
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027084)]
        [BrowsableAttribute(false)]
        public virtual object TextControl {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("TextControl", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TextControl;
            }
        }

        /// <summary>
        /// Read-only and untyped like TextControl. It exposes the COM object's HelpControl.
        /// </summary>
        [BrowsableAttribute(false)]
        [DispIdAttribute(1745027083)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public virtual object HelpControl {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("HelpControl", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HelpControl;
            }
        }

        /// <summary>
        /// Hidden from designer serialization, so a value set in the designer is not written to
        /// generated code. Set it at run time once ocx exists.
        /// </summary>
        [DispIdAttribute(1745027082)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public virtual string Mask {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Mask", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Mask;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Mask", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Mask = value;
            }
        }

        /// <summary>
        /// Typed as short to match the COM property, so callers must narrow larger int values
        /// themselves.
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027081)]
        public virtual short MaxLength {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("MaxLength", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MaxLength;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("MaxLength", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MaxLength = value;
            }
        }

        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027080)]
        public virtual string HelpCaption {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("HelpCaption", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.HelpCaption;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("HelpCaption", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.HelpCaption = value;
            }
        }

        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027079)]
        public virtual bool AutoFormat {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("AutoFormat", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AutoFormat;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("AutoFormat", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AutoFormat = value;
            }
        }

        /// <summary>
        /// Reads and writes the COM object's own Text property, not the Control.Text that this
        /// wrapper inherits.
        /// </summary>
        [DispIdAttribute(1745027078)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public virtual string CtlText {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlText", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Text;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlText", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Text = value;
            }
        }
        
        /// <summary>
        /// Passed straight through as a DateTime with no conversion here. It is hidden from the
        /// property grid.
        /// </summary>
        [DispIdAttribute(1745027077)]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [BrowsableAttribute(false)]
        public virtual System.DateTime Value {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Value", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Value;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Value", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Value = value;
            }
        }
        
        /// <summary>
        /// Sets the COM object's Enabled flag, not the Enabled property that this wrapper inherits
        /// from Control.
        /// </summary>
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027076)]
        public virtual bool CtlEnabled {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlEnabled", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Enabled;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlEnabled", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Enabled = value;
            }
        }
        
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027075)]
        public virtual bool Locked {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Locked", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Locked;
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("Locked", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Locked = value;
            }
        }
        
        /// <summary>
        /// Converts in both directions through AxHost helpers, between System.Drawing.Color and the
        /// OLE color value that the COM object keeps as an unsigned 32-bit number.
        /// </summary>
        [System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027074)]
        public virtual System.Drawing.Color CtlBackColor {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlBackColor", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return AxHost.GetColorFromOleColor(this.ocx.BackColor);
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlBackColor", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BackColor = AxHost.GetOleColorFromColor(value);
            }
        }
        
        /// <summary>
        /// Uses the same OLE color conversion as CtlBackColor, applied to the COM object's
        /// ForeColor.
        /// </summary>
        [System.Runtime.InteropServices.ComAliasNameAttribute("System.UInt32")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027073)]
        public virtual System.Drawing.Color CtlForeColor {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlForeColor", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return AxHost.GetColorFromOleColor(this.ocx.ForeColor);
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlForeColor", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ForeColor = AxHost.GetOleColorFromColor(value);
            }
        }
        
        /// <summary>
        /// The getter builds a .NET Font from the COM IFont. The setter converts the Font to an
        /// IFont and casts it to stdole.StdFont, the type the COM property takes.
        /// </summary>
        [System.Runtime.InteropServices.ComAliasNameAttribute("stdole.StdFont")]
        [DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        [DispIdAttribute(1745027072)]
        public virtual System.Drawing.Font CtlFont {
            get {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlFont", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return AxHost.GetFontFromIFont(this.ocx.Font);
            }
            set {
                if (this.ocx == null) {
                    throw new AxHost.InvalidActiveXStateException("CtlFont", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Font = ((stdole.StdFont)(AxHost.GetIFontFromFont(value)));
            }
        }

        /// <summary>
        /// Mouse and key events carry the COM control's arguments in the __XDate_* classes. Each
        /// event is raised only through its matching internal Raise method below.
        /// </summary>
        public event __XDate_MouseUpEventHandler MouseUpEvent;

        public event __XDate_MouseMoveEventHandler MouseMoveEvent;

        public event __XDate_MouseDownEventHandler MouseDownEvent;

        public event __XDate_KeyUpEventHandler KeyUpEvent;

        public event __XDate_KeyPressEventHandler KeyPressEvent;

        public event __XDate_KeyDownEventHandler KeyDownEvent;

        /// <summary>
        /// DblClick and ClickEvent carry no data beyond plain EventArgs.
        /// </summary>
        public event System.EventHandler DblClick;

        /// <summary>
        /// This is the event named by DefaultEventAttribute, which the designer picks by default.
        /// </summary>
        public event System.EventHandler ClickEvent;

        /// <summary>
        /// Forwards to the COM method with no arguments. Like the properties, it throws
        /// InvalidActiveXStateException while ocx is null.
        /// </summary>
        public virtual void ShowCalendar() {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException("ShowCalendar", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ShowCalendar();
        }
        /// <summary>
        /// Sends the date as text plus a window handle given as int, and returns the COM method's
        /// string result. The top and left parameters are marked optional, so callers may leave
        /// them out.
        /// </summary>
        public virtual string InputTextDate(string textDate, int hWnd, [Optional] System.Single top, [Optional] System.Single left) {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException("InputTextDate", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InputTextDate(textDate, hWnd, top, left);
        }
        /// <summary>
        /// DateTime counterpart of InputTextDate. It takes the same window handle and optional
        /// position arguments and returns the COM method's DateTime.
        /// </summary>
        public virtual System.DateTime InputDate(System.DateTime idxDate, int hWnd, [Optional] System.Single top, [Optional] System.Single left) {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException("InputDate", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InputDate(idxDate, hWnd, top, left);
        }

        /// <summary>
        /// AxHost calls this to hook up events. It wraps this control in the multicaster and
        /// registers that with the COM object's connection point for the __XDate interface. Any
        /// exception is swallowed, so a failure leaves cookie null and no events arrive.
        /// </summary>
        protected override void CreateSink() {
            try {
                this.eventMulticaster = new AxXDateEventMulticaster(this);
                this.cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(Evtazo.__XDate));
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Disconnects the registration made in CreateSink. Any exception is ignored, including the
        /// one thrown when cookie was never assigned.
        /// </summary>
        protected override void DetachSink() {
            try {
                this.cookie.Disconnect();
            }
            catch (System.Exception) {
            }
        }

        /// <summary>
        /// Casts the object returned by GetOcx to _XDate and stores it. If the cast throws, the
        /// exception is swallowed and ocx stays null, so forwarding members report
        /// InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces() {
            try {
                this.ocx = ((Evtazo._XDate)(this.GetOcx()));
            }
            catch (System.Exception) {
            }
        }
        /// <summary>
        /// These internal entry points are how incoming events reach subscribers. Each checks for a
        /// handler first, so an event with no subscriber is dropped instead of throwing.
        /// </summary>
        internal void RaiseOnMouseUpEvent(object sender, __XDate_MouseUpEvent e) {
            if (this.MouseUpEvent != null) {
                this.MouseUpEvent(sender, e);
            }
        }
        internal void RaiseOnMouseMoveEvent(object sender, __XDate_MouseMoveEvent e) {
            if (this.MouseMoveEvent != null) {
                this.MouseMoveEvent(sender, e);
            }
        }
        /// <summary>
        /// Same pattern as the mouse-up method, with the mouse-down arguments object passed through
        /// unchanged.
        /// </summary>
        internal void RaiseOnMouseDownEvent(object sender, __XDate_MouseDownEvent e) {
            if (this.MouseDownEvent != null) {
                this.MouseDownEvent(sender, e);
            }
        }
        internal void RaiseOnKeyUpEvent(object sender, __XDate_KeyUpEvent e) {
            if (this.KeyUpEvent != null) {
                this.KeyUpEvent(sender, e);
            }
        }
        /// <summary>
        /// The arguments object is handed to handlers as is, so handlers see the same instance the
        /// caller built.
        /// </summary>
        internal void RaiseOnKeyPressEvent(object sender, __XDate_KeyPressEvent e) {
            if (this.KeyPressEvent != null) {
                this.KeyPressEvent(sender, e);
            }
        }
        internal void RaiseOnKeyDownEvent(object sender, __XDate_KeyDownEvent e) {
            if (this.KeyDownEvent != null) {
                this.KeyDownEvent(sender, e);
            }
        }

        /// <summary>
        /// Passes the sender and EventArgs unchanged to DblClick handlers.
        /// </summary>
        internal void RaiseOnDblClick(object sender, System.EventArgs e) {
            if (this.DblClick != null) {
                this.DblClick(sender, e);
            }
        }

        /// <summary>
        /// Passes the sender and EventArgs unchanged to ClickEvent handlers.
        /// </summary>
        internal void RaiseOnClickEvent(object sender, System.EventArgs e) {
            if (this.ClickEvent != null) {
                this.ClickEvent(sender, e);
            }
        }
    }
}
