/*
 * Reads an application type name from serialized attributes and maps it to the ApplicationId enum.
 * The static ParseFdtApplicationIdElement does the text-to-enum conversion.
 * GetFdtApplicationIdInParentElement first locates the relevant child element and then calls it.
 * The instance path, ParseFdtElement to ParseFdtApplicationIdsElement to the ExecutableFunction
 * overload, does the same and stores the result on an ExecutableFunction.
 */
using System;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;
using Fdt;
using Fdt.Dtm.Functions;
using ApplicationId = Fdt.Dtm.Functions.ApplicationId;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    internal class FdtApplicationIdSchema : DeserializerSchemaBase<FdtApplicationIdSchemaInfo>
    {
        public FdtApplicationIdSchema() { }

        #region Static FdtApplicationId Parsers

        internal static ApplicationId? ParseFdtApplicationIdElement(string elementValue)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return null;
            }

            string applicationIDText = GetAttributeToClass<string>(elementValue, FdtApplicationIdSchemaInfo.ATTRIBUTE_FDTAPPLICATIONTYPE, true);

            // The unknown type is renamed to the dummy type before the prefix is trimmed.
            if (applicationIDText.Equals("FDT_APPLICATION_UNKNOWN"))
            {
                applicationIDText = "FDT_APPLICATION_DUMMY";
            }

            // For example, "FDT_APPLICATION_DUMMY" loses one character and becomes
            // "DT_APPLICATION_DUMMY", which no longer starts with "FDT_". Substring(3) then yields
            // "APPLICATION_DUMMY" for Enum.Parse. A name with no matching enum member makes
            // Enum.Parse throw ArgumentException.
            while (applicationIDText.StartsWith("FDT_"))
            {
                applicationIDText = applicationIDText.Substring(1);
            }

            return (ApplicationId)Enum.Parse(typeof(ApplicationId), applicationIDText.Substring(3));
        }

        internal static void ParseFdtApplicationIdElement(string elementValue, ExecutableFunction instance)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            instance.ApplicationId = ParseFdtApplicationIdElement(elementValue);
        }

        internal static ApplicationId? GetFdtApplicationIdInParentElement(string elementValue)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return null;
            }

            return ParseFdtApplicationIdElement(GetElement(elementValue, FdtApplicationIdSchemaInfo.ELEMENT_FDTAPPLICATIONTYPE));
        }


        internal void ParseFdtApplicationIdsElement(string elementValue, ExecutableFunction instance)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            ParseFdtApplicationIdElement(GetElement(elementValue, FdtApplicationIdSchemaInfo.ELEMENT_FDTAPPLICATIONTYPE), instance);
        }

        /// <summary>
        /// Unlike the reports schema, a wrong instance type here is an error rather than being
        /// ignored.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string elementValue, TDataType instance)
        {
            ExecutableFunction execFucntion = instance as ExecutableFunction;

            if (execFucntion == null)
            {
                throw new ArgumentException("Expected the type to be ExecutableFunction");
            }

            ParseFdtApplicationIdsElement(GetElement(elementValue, FdtApplicationIdSchemaInfo.ELEMENT_FDTAPPLICATIONTYPES), execFucntion);
        }

        #endregion
    }
}
