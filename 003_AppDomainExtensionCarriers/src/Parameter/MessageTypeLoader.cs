/*
 * Loads assemblies named in message type strings from the files under a root folder.
 * LoadMessageTypes picks request, event or response message types according to the category. It
 * then collects the distinct assembly parts that follow the first comma of each MsgType. Next it
 * searches every .dll below the root once and loads the file whose name matches each assembly's
 * simple name. Missing files and load failures are skipped without an error.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security;
using Fdt.Dtm;

namespace Fdt.InteractionManagement.Utilities
{
	internal class MessageTypeLoader
	{
		public enum LoadingCategory
		{
			MessagingInterfaceProvider,
			DtmUi,
			PrivateMessageSender
		}

		public static void LoadMessageTypes(DtmMessageTypes dtmMessageTypes, LoadingCategory category, string dtmRootPath)
		{
			// A null set of message types returns before the root folder is read.
			if (dtmMessageTypes == null)
			{
				return;
			}

			var referencedAssemblies = new List<string>();
			switch (category)
			{
				case LoadingCategory.MessagingInterfaceProvider:
					AddReferencedAssemblies(dtmMessageTypes.RequestMessageTypes, referencedAssemblies);
					break;
				case LoadingCategory.DtmUi:
					AddReferencedAssemblies(dtmMessageTypes.EventMessageTypes, referencedAssemblies);
					AddReferencedAssemblies(dtmMessageTypes.ResponseMessageTypes, referencedAssemblies);
					break;
				case LoadingCategory.PrivateMessageSender:
					AddReferencedAssemblies(dtmMessageTypes.ResponseMessageTypes, referencedAssemblies);
					break;
			}
			LoadReferencedAssemblies(dtmRootPath, referencedAssemblies);
		}

		private static void AddReferencedAssemblies(IEnumerable<MessageType> dtmMessageTypes,
			List<string> referencedAssemblies)
		{
			if (dtmMessageTypes == null)
			{
				return;
			}

			foreach (MessageType messageType in dtmMessageTypes)
			{
				// Example: "Ns.Msg, Msgs" yields "Msgs" once the leading comma and spaces are
				// trimmed. A MsgType with no comma, or with a comma at position 0, adds nothing.
				var commaPosition = messageType.MsgType.IndexOf(',');
				if (commaPosition > 0)
				{
					var referencedAssembly = messageType.MsgType.Substring(commaPosition).Trim(new[] {' ', ','});
					if (!referencedAssemblies.Contains(referencedAssembly))
					{
						referencedAssemblies.Add(referencedAssembly);
					}
				}
			}
		}

		private static void LoadReferencedAssemblies(string dtmRootPath, IEnumerable<string> referencedAssemblies)
		{
			var rootDirectory = new DirectoryInfo(dtmRootPath);
			// Every .dll in all subfolders is listed once, and each assembly lookup below scans
			// this array.
			var dllFiles = rootDirectory.GetFiles("*.dll", SearchOption.AllDirectories);
			foreach (string referencedAssembly in referencedAssemblies)
			{
				LoadReferencedAssembly(referencedAssembly, dtmRootPath, dllFiles);
			}
		}

		[SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods",
			Justification = "It is required by FDT2 specification.")]
		private static void LoadReferencedAssembly(string fullName, string dtmRootPath, IEnumerable<FileInfo> dllFiles)
		{
			// Only the simple name before any comma is kept. For example, "Msgs, Culture=neutral"
			// becomes "Msgs.dll", and a name with no comma is used whole.
			var commaPosition = fullName.IndexOf(',');
			if (commaPosition == -1)
			{
				commaPosition = fullName.Length;
			}

			var name = fullName.Substring(0, commaPosition) + ".dll";
			// The first file with that name in any subfolder is used, compared without regard to
			// case.
			var location = dllFiles.FirstOrDefault(
				f => string.Compare(f.Name, name, StringComparison.OrdinalIgnoreCase) == 0);
			if (location == null)
			{
				return;
			}

			var locationFullPath = location.FullName;
			// IO, bad-image and security errors from LoadFrom are swallowed, so the loop in
			// LoadReferencedAssemblies goes on to the next assembly.
			try
			{
				Assembly.LoadFrom(locationFullPath);
			}
			catch (IOException)
			{
			}
			catch (BadImageFormatException)
			{
			}
			catch (SecurityException)
			{
			}
		}
	}
}
