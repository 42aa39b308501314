using System;
using System.Collections.Generic;
using Fdt.Dtm.Network;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1Runtime
{
    /// <summary>
    /// A helper class, which encapsulates a BusCategory and a list of PhysicalLayers.
    /// Used while building substructures, to avoid parallel neighbour-lists.
    /// </summary>
    internal class Fdt1BusProtocolInfo
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1BusProtocolInfo"/> class.
        /// </summary>
        /// <param name="busCategory">The corresponding BusCategory (e.g. a Port).</param>
        /// <param name="physicalLayers">The corresponding PhysicalLayers (e.g. a StandardDeviceProtocolType).</param>
        internal Fdt1BusProtocolInfo(BusCategory busCategory, IEnumerable<PhysicalLayer> physicalLayers)
        {
            // A value must be given for busCategory.
            if (busCategory == null)
                throw new ArgumentNullException("busCategory");

            // Store
            this.BusCategory = busCategory;

            // Prepare list.
            if (physicalLayers != null)
            {
                // Copies the input so later changes to the caller's sequence do not affect this
                // instance.
                FdtList<PhysicalLayer> tmpLayers = new FdtList<PhysicalLayer>();
                tmpLayers.AddRange(physicalLayers);

                // Strip null-values
                this.PhysicalLayers = FdtDatatypeHelper.GetValidList<PhysicalLayer>(tmpLayers);
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets or sets the bus category.
        /// </summary>
        internal BusCategory BusCategory { get; set; }

        /// <summary>
        /// Gets or sets the physical layers.
        /// </summary>
        internal FdtList<PhysicalLayer> PhysicalLayers { get; set; }

        #endregion
    }
}
