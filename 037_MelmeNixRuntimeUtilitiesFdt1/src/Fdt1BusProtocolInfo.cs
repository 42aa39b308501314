using System;
using System.Collections.Generic;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// Class for holding relevant information about a supported protocol.
    /// </summary>
    public class Fdt1BusProtocolInfo
    {
        /// <summary>
        /// Constructor for the protocol info.
        /// </summary>
        internal Fdt1BusProtocolInfo(Fdt.BusCategory busCategory, IEnumerable<Fdt.Dtm.Network.PhysicalLayer> physicalLayers)
        {
            // A category is mandatory; physical layers may be null, in which case PhysicalLayers
            // stays null rather than becoming an empty list.
            if (busCategory == null)
            {
                throw new ArgumentNullException("busCategory");
            }

            BusCategory = busCategory;
            if (physicalLayers != null)
            {
                // The layers are copied into a new FdtList, so later changes to the caller's
                // sequence do not reach this object.
                Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer> fdtList = new Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer>();
                fdtList.AddRange(physicalLayers);
                PhysicalLayers = Fdt3DatatypeHelper.GetValidList(fdtList);
            }
        }

        /// <summary>
        /// Gets or sets the bus category.
        /// </summary>
        public Fdt.BusCategory BusCategory { get; set; }

        /// <summary>
        /// Gets or sets the physical layers that supports this bus categoy.
        /// </summary>
        public Fdt.FdtList<Fdt.Dtm.Network.PhysicalLayer> PhysicalLayers { get; set; }
    }
}
