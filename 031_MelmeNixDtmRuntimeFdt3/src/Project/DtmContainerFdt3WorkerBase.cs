using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using System;
using System.Linq;

namespace MelmeNix.DtmRuntime.Fdt3.Project
{
    /// <summary>
    /// Base class for DTM container manipulating classes (<see cref="DtmContainerFdt3"/>).
    /// </summary>
    internal class DtmContainerFdt3WorkerBase : BaseAspectsFdt3
    {
        #region fields

        /// <summary>
        /// A DTM id of the current instance.
        /// </summary>
        private readonly string dtmId;

        /// <summary>
        /// A DTM tag of the current instance.
        /// </summary>
        private readonly string dtmTag;

        #endregion

        #region constructor

        /// <summary>
        /// Constructor of the class.
        /// </summary>
        /// <param name="aspects">The <see cref="IBaseAspects"/> instance of the current client.</param>
        /// <param name="dtm">A <see cref="IDtmContainerFdt3"/> instance.</param>
        protected DtmContainerFdt3WorkerBase(IBaseAspects aspects, IDtmContainerFdt3 dtm)
            : base(aspects)
        {
            // A worker cannot exist without a container; the id and tag are copied once here, so
            // later changes to the container's tag are not seen by this worker.
            if (dtm == null)
            {
                throw new ArgumentNullException(nameof(dtm));
            }

            // The cast reaches the id through the base container interface.
            dtmId = ((IDtmContainer)dtm).DtmId;
            dtmTag = dtm.DtmTag;
        }

        #endregion

        #region properties

        /// <summary>
        /// Gets the DTM id.
        /// </summary>
        public string DtmId => dtmId;

        /// <summary>
        /// Gets the DTM's tag string..
        /// </summary>
        public string DtmSystemGuiLabel => dtmTag;

        #endregion

        #region methods

        /// <summary>
        /// Logs a DTM event using the passed arguments.
        /// The DTM id and the DTM GUI label of the current instance are set as the first arguments, the other arguments are taken from the method
        /// parameters..
        /// </summary>
        /// <param name="type">The <see cref="LogEventTypeEnum"/> of the log.</param>
        /// <param name="source">Name of the log source.</param>
        /// <param name="message">The log message as a string.</param>
        /// <param name="data">Other data to be written to the log.</param>
        protected void LogDtmEvent(LogEventTypeEnum type, string source, string message, params object[] data)
        {
            // Every event logged by a worker carries the id and label of its container, so log
            // readers can tell which instance wrote it.
            var e = new LogEvent()
            {
                DtmId = DtmId,
                DtmSystemGuiLabel = DtmSystemGuiLabel,
                Type = type,
                Source = source,
                Message = message,
                Data = data
            };

            LogEvent(e);
        }
        #endregion
    }
}
