/*
 * The common identity inherited by the descriptor-based interfaces: an id, a version string and an
 * object type.
 */
using System;
using JALREFEN.Enumerations;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelDescriptor
    {
        string Id { get;}

        String Version { get;}

        JALREFEN.Enumerations.QuaneVelEnumObjectTyp ObjectTyp { get; }
    }
}
