/*
 * Opens a template file from a menu or button action. The constructor builds the visible caption
 * from a prefix and the file name, and keeps the full path for the tooltip. It hands the static
 * Action_OpenTemplate to the base class as the callback. That callback casts the action back to
 * this type and calls FactoryOpenTemplate. ActionOnSuccess runs only when the open reports
 * success, and any exception is shown through PWDebug instead of being rethrown.
 */
using TorneRo;
using System;
using System.Windows;
using PWUtil5;
using JALREFEN;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using PWUtil.WPF.Extensions;
using PWUtil.WPF.Classes.Action;
using System.IO;
using JALREFEN.Exceptions;

namespace QuaneVel.Classes.Actions
{
    public class clsActionOpenTemplate:clsAction
    {
        public clsActionOpenTemplate(string filename, string menuprefix, Action<clsAction>actiononsuccess=null):base("btOpenFile",
                                menuprefix+filename,
                                "ImageButtonFile",
                                Action_OpenTemplate,
                                true)
        {
            string dirname = Path.GetDirectoryName(filename);
            // Directories longer than 17 characters are cut to their first 12. For example,
            // "C:\Templates\Diagnosis\a.tpl" becomes prefix + "C:\Templates ... \a.tpl", while
            // "C:\Templates\Diag" (exactly 17) is kept whole.
            if(dirname.Length > 17)
            {
                Caption = menuprefix + //keep menuprefix here because in diag pattern listing we want no cut
                            dirname.Substring(0, 12) + //cut path
                            " ... \\" +
                            Path.GetFileName(filename);
            }
            Filename = filename;
            ActionOnSuccess = actiononsuccess;
            // The tooltip always holds the full path, even when the caption is shortened.
            Tooltip = filename;
        }

        public clsActionOpenTemplate(string filename, Action<clsAction>actiononsuccess = null) : this(filename, "", actiononsuccess) { }

        public string Filename { get; private set; }

        static void Action_OpenTemplate(clsAction action)
        {
            try
            {
                PWDebug.TraceIn();
                clsActionOpenTemplate me=action as clsActionOpenTemplate;
                // Because of short-circuiting, FactoryOpenTemplate is reached only for a non-empty
                // Filename on this action type.
                if (me != null && !string.IsNullOrEmpty(me.Filename) && FactoryOpenTemplate(me.Filename))
                {
                    if(action.ActionOnSuccess!=null)
                        action.ActionOnSuccess(action);
                }
                PWDebug.TraceOut(null);
            }
            catch(Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }
        public static bool FactoryOpenTemplate(string filename)
        {
            bool rtnb = false;
            IQuaneVelAction actionint = ((App)(Application.Current)).PWApp.SOLRIRELAction;
            // Each request gets a fresh id from clsGuid, keeps the current save mode, and passes
            // no callback or state.
            IAsyncResult rtn = actionint.BeginOpenTemplate(clsGuid.GetGuid(false),
                                                     filename,
                                                     QuaneVelEnumSaveMode.eKeepCurrent,
                                                     null,
                                                     null);
            // A null handle becomes an internal-error exception, which Action_OpenTemplate catches
            // and displays.
            if (rtn != null)
            {
                // Calling End right after Begin waits for the result, so the method returns only
                // once the open has finished.
                rtnb = actionint.EndOpenTemplate(rtn);
                return rtnb;
            }
            else throw new QuaneVelExceptionInternalError("IQuaneVelAction->BeginOpenTemplate returned null");

        }



    }
}
