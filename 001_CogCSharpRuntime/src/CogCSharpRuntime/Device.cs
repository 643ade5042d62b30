using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace CogCSharpRuntime
{
    /// <summary>
    /// Class representing a Cog device
    /// </summary>
    public class Device : IDisposable
    {
        private IntPtr _mobject;
        private Dictionary<string, Control> _controls;
        private string _name;
        private Communicator _comm;

        // private native func used to get name
        [DllImport("CogRuntime", EntryPoint = "getDeviceName")]
        private static extern void getDeviceName(IntPtr dev, [MarshalAs(UnmanagedType.LPStr)] StringBuilder name);

        // private native call to get native objects for my controls
        [DllImport("CogRuntime", EntryPoint = "getControls")]
        private static extern void getControls(IntPtr dev, [Out] IntPtr ctrls);

        // private native func to get number of controls
        [DllImport("CogRuntime", EntryPoint = "getControlCount")]
        private static extern int getControlCount(IntPtr dev);

        // private native func to dispose native structure
        [DllImport("CogRuntime", EntryPoint = "deleteDevice")]
        private static extern void deleteDevice(IntPtr dev);

        // constructor - requires native Cog device object
        public Device(IntPtr pobject, Communicator parent)
        {
            _mobject = pobject;
            _comm = parent;
            _controls = new Dictionary<string, Control>();

            // get identifying properties for me
            StringBuilder sb = new StringBuilder(512);
            getDeviceName(_mobject, sb);
            _name = sb.ToString();
            
            // get my controls
            int N = getControlCount(_mobject);
            IntPtr[] mp_ctrls = new IntPtr[N];
            GCHandle gch_mp_ctrls = GCHandle.Alloc(mp_ctrls, GCHandleType.Pinned);
            getControls(_mobject, gch_mp_ctrls.AddrOfPinnedObject());
            gch_mp_ctrls.Free();

            // create my managed control objects
            for (int n = 0; n < N; ++n)
            {
                if (mp_ctrls[n] != IntPtr.Zero)
                {
                    Control bc_ctrl = new Control(mp_ctrls[n], _comm);
                    _controls[bc_ctrl.Name] = bc_ctrl;
                }
            }
        }

        // finalizer
        ~Device()
        {
            _name = "";
            _mobject = IntPtr.Zero;
            _controls.Clear();
            _comm = null;
        }

        // name
        public string Name
        {
            get { return _name; }
        }

        // get control names
        public string[] getControlNames()
        {
            string[] Arr = new string[_controls.Keys.Count];
            _controls.Keys.CopyTo(Arr, 0);
            return Arr;
        }

        // get control by name
        public Control getControlByName(string name)
        {
            if (name != null && name.Length>0)
            {
                Control ctrl;
                return _controls.TryGetValue(name, out ctrl) ? ctrl : null;
            }
            else
            {
                return null;
            }
        }

        // dispose - clear my things
        public void Dispose()
        {
            // get rid of my controls
            _name = "";
            _mobject = IntPtr.Zero;
            foreach (Control ctrl in _controls.Values)
            {
                ctrl.Dispose();
            }
            _controls.Clear();
            _comm = null;
        }
    }
}
