/*
 * Builds a lookup from type names to the resolved types of a DTM's request messages. Each type is
 * stored under its short name and under its full name. Names that cannot be resolved are left out.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    internal class FdtMessageTypesCache
    {
        private readonly Dictionary<string, Type> _messageTypesByName;

        public FdtMessageTypesCache(Fdt.Dtm.DtmMessageTypes messageTypes)
        {
            var messages = GetMessageTypes(messageTypes);
            // The capacity is twice the type count, because each type can add two keys.
            _messageTypesByName = new Dictionary<string, Type>(messages.Length * 2);
            foreach (var item in messages)
            {
                // Short names can collide. For example, types A.Msg and B.Msg both write the key
                // "Msg", and the type written last wins, while their full names stay separate
                // keys.
                this._messageTypesByName[item.Name] = item;

                if (item.FullName != null)
                {
                    this._messageTypesByName[item.FullName] = item;
                }
            }
        }

        private Type[] GetMessageTypes(Fdt.Dtm.DtmMessageTypes messageTypes)
        {
            var allTypes = new HashSet<Type>();
            // Only request message types are read. A name that TypeParser cannot resolve gives
            // null and is skipped.
            foreach (var item in messageTypes.RequestMessageTypes)
            {
                var parsedType = TypeParser.GetType(item.MsgType);
                if (parsedType != null)
                {
                    // The HashSet keeps each resolved type once, even if several entries name it.
                    if (!allTypes.Contains(parsedType))
                        allTypes.Add(parsedType);
                }
            }

            return new List<Type>(allTypes).ToArray();
        }

        public Type FindType(string fullName)
        {
            // An unknown name gives null. A null name makes Dictionary.TryGetValue throw
            // ArgumentNullException.
            this._messageTypesByName.TryGetValue(fullName, out var result);
            return result;
        }
    }
}
