using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.DirectX.Direct3D;

namespace G_TXD
{
    /// <summary>
    /// A Direct3D device on a control (the render box). Each render() clears the frame, lets the
    /// OnRender handlers draw into it and presents it; while ExtraInformation is on, InfoMessage is
    /// then written in the control's top left corner.
    /// </summary>
    public class SimpleRenderer : IDisposable
    {
        public delegate void RenderEvent(SimpleRenderer sender, RenderEventArgs e);

        public class RenderEventArgs : EventArgs
        {
        }

        public event RenderEvent OnRender;

        private Control target;
        private Form owner;
        private Device device;
        private bool extraInformation;
        private string infoMessage = "";

        public SimpleRenderer(Control target, Form owner)
        {
            this.target = target;
            this.owner = owner;
        }

        /// <summary>
        /// Creates the device; false when Direct3D refuses one, and Device then stays null.
        /// </summary>
        public bool initializeGraphics()
        {
            try
            {
                PresentParameters presentParams = new PresentParameters();
                presentParams.Windowed = true;
                presentParams.SwapEffect = SwapEffect.Discard;
                device = new Device(0, DeviceType.Hardware, target, CreateFlags.SoftwareVertexProcessing, presentParams);
                return true;
            }
            catch (InvalidCallException)
            {
                device = null;
                return false;
            }
        }

        public void render()
        {
            if (device == null || target.IsDisposed)
                return;
            device.Clear(ClearFlags.Target, target.BackColor, 1.0f, 0);
            device.BeginScene();
            if (OnRender != null)
                OnRender(this, new RenderEventArgs());
            device.EndScene();
            device.Present();
            if (extraInformation && infoMessage != "")
            {
                using (Graphics graphics = target.CreateGraphics())
                {
                    graphics.DrawString(infoMessage, owner.Font, Brushes.White, 4, 4);
                }
            }
        }

        public Device Device
        {
            get { return device; }
        }

        public bool ExtraInformation
        {
            get { return extraInformation; }
            set
            {
                extraInformation = value;
                target.Invalidate();
            }
        }

        public string InfoMessage
        {
            get { return infoMessage; }
            set
            {
                infoMessage = value;
                target.Invalidate();
            }
        }

        public void Dispose()
        {
            if (device != null)
                device.Dispose();
            device = null;
        }
    }
}
