// Stand-in FDT 2 DTM: the simulated field device (a pressure transmitter).
using System;
using System.Text;

namespace SimDtmFdt2
{
    /// <summary>
    /// The simulated device. On its bus it answers text telegrams: "READ id" gives the value,
    /// "WRITE id=value" stores it and gives "OK", "RESET" restarts the device, which drops the
    /// connection; anything else gives "ERROR".
    /// </summary>
    public sealed class SimDevice
    {
        private readonly SimParameterStore _parameters = new SimParameterStore();

        /// <summary>Raised with id and new value when a parameter changes.</summary>
        public event Action<string, string> ParameterChanged;

        /// <summary>Raised with the reason when the device drops the connection.</summary>
        public event Action<string> ConnectionLost;

        public SimParameterStore Parameters
        {
            get { return _parameters; }
        }

        public string Read(string id)
        {
            return _parameters.Get(id);
        }

        public void Write(string id, string value)
        {
            if (_parameters.Set(id, value) && ParameterChanged != null)
            {
                ParameterChanged(id, value);
            }
        }

        public byte[] Execute(byte[] telegram)
        {
            var request = Encoding.UTF8.GetString(telegram ?? new byte[0]);
            string answer;
            try
            {
                answer = Answer(request);
            }
            catch (Fdt.FdtException)
            {
                answer = "ERROR";
            }
            return Encoding.UTF8.GetBytes(answer);
        }

        private string Answer(string request)
        {
            if (request.StartsWith("READ ", StringComparison.Ordinal))
            {
                return Read(request.Substring(5));
            }
            if (request.StartsWith("WRITE ", StringComparison.Ordinal))
            {
                var assignment = request.Substring(6);
                var separator = assignment.IndexOf('=');
                if (separator < 0)
                {
                    return "ERROR";
                }
                Write(assignment.Substring(0, separator), assignment.Substring(separator + 1));
                return "OK";
            }
            if (request == "RESET")
            {
                if (ConnectionLost != null)
                {
                    ConnectionLost("Device restarted.");
                }
                return "OK";
            }
            return "ERROR";
        }
    }
}
