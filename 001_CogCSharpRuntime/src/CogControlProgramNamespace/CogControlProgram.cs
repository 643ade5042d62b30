/*
 * Base class for programs that drive devices through a Communicator. Exec runs Setup and continues
 * only if the link is available and at least one device name is reported. It then calls GetDevices
 * and repeats ControlLoop while ExitCondition returns true and the link stays up, ending with
 * CleanUp if the link is still available. Subclasses must set the address, port and project path
 * fields before Exec, since Setup reads them.
 */
using CogCSharpRuntime;
using System;

namespace CogControlProgramNamespace
{
    public abstract class CogControlProgram : IDisposable
    {        
        protected Communicator _comm;        
        protected String _localIPAddress;
        protected int _localPort;
        protected String _remoteIPAddress;
        protected int _remotePort;
        protected String _simProjectPath;
        public abstract void GetDevices();

        public abstract void ControlLoop();
        public abstract void CleanUp();
        public abstract Boolean ExitCondition();

        public virtual void Setup() {
            // The communicator is created only once, so one assigned earlier by a subclass is
            // kept.
            if (_comm == null) {
                _comm = new Communicator(_localIPAddress, _localPort, _remoteIPAddress, _remotePort, 2000);
            }
            if (_comm != null)
            {
                _comm.ProjectPath = _simProjectPath;
                _comm.TryReconnect(2000);
                
            }
        }

        public void TryReconnect() 
        {
            if (_comm != null)
            {
                _comm.TryReconnect(2000);
                if (_comm.isAvailable()) {
                    // Devices are fetched again only when the reconnect actually made the link
                    // available.
                    GetDevices();
                }
            }
            else {
                Console.WriteLine("Comm is Null... ");
            }
        }

        public void Exec() {
            Setup();
            if (_comm.isAvailable() && _comm.GetDeviceNames().Length > 0) {
                GetDevices();
                while (ExitCondition() && _comm.isAvailable())
                {
                    ControlLoop();
                }
                if (_comm.isAvailable()) {
                    CleanUp();
                }
                return;
            }
            
            return;            
        }

        public void Dispose()
        {
            _comm.Dispose();
        }
    }
}
