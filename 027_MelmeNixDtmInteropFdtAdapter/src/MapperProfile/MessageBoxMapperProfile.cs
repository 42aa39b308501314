/*
 * Registers two-way AutoMapper conversions between the frame UI message box enums and the WPF
 * System.Windows ones, covering buttons, images and results. Each direction is a switch over the
 * source value that names every mapped member explicitly. Any other value throws
 * ArgumentOutOfRangeException, so an unlisted value fails at mapping time instead of being carried
 * over by its number. The three setup methods register distinct type pairs, so their call order
 * does not change the result.
 */
using System;
using AutoMapper;
using Fdt.Frame.Ui;
using static MelmeNix.DtmInterop.FdtAdapter.MapperProfile.MessageBoxMapperProfile;

namespace MelmeNix.DtmInterop.FdtAdapter.MapperProfile
{
    internal class MessageBoxMapperProfile : Profile
    {
        public MessageBoxMapperProfile()
        {
            SetButtonTypeConversions();
            SetImageTypeConversions();
            SetResultTypeConversions();
        }

        private void SetImageTypeConversions()
        {
            // Error, Warning and Information map to WPF's Hand, Exclamation and Asterisk. In WPF,
            // Error and Stop share Hand's value, Warning shares Exclamation's and Information
            // shares Asterisk's, so the same-named WPF members would give identical numbers.
            CreateMap<MessageBoxImage, System.Windows.MessageBoxImage>().ConvertUsing((sourceImage, destImg) =>
            {
                switch (sourceImage)
                {
                    case MessageBoxImage.None:
                        return System.Windows.MessageBoxImage.None;
                    case MessageBoxImage.Error:
                        return System.Windows.MessageBoxImage.Hand;
                    case MessageBoxImage.Question:
                        return System.Windows.MessageBoxImage.Question;
                    case MessageBoxImage.Warning:
                        return System.Windows.MessageBoxImage.Exclamation;
                    case MessageBoxImage.Information:
                        return System.Windows.MessageBoxImage.Asterisk;
                    default:
                        // Any value outside the five listed, such as an integer cast to the enum,
                        // is rejected rather than converted.
                        throw new ArgumentOutOfRangeException(nameof(sourceImage), sourceImage, null);
                }
            });

            // Because WPF Error, Stop and Hand share one value, a source of Error or Stop matches
            // the Hand case and becomes Error. Likewise Warning arrives through Exclamation and
            // Information through Asterisk, so every WPF alias maps back correctly.
            CreateMap< System.Windows.MessageBoxImage, MessageBoxImage>().ConvertUsing((sourceImage, destImg) =>
            {
                switch (sourceImage)
                {
                    case System.Windows.MessageBoxImage.None:
                        return MessageBoxImage.None;
                    case System.Windows.MessageBoxImage.Hand:
                        return MessageBoxImage.Error;
                    case System.Windows.MessageBoxImage.Question:
                        return MessageBoxImage.Question;
                    case System.Windows.MessageBoxImage.Exclamation:
                        return MessageBoxImage.Warning;
                    case System.Windows.MessageBoxImage.Asterisk:
                        return MessageBoxImage.Information;
                    default:
                        // WPF values outside these five, such as a cast integer, have no frame
                        // counterpart and throw.
                        throw new ArgumentOutOfRangeException(nameof(sourceImage), sourceImage, null);
                }
            });
        }


        private void SetButtonTypeConversions()
        {
            // The four button layouts map by name. Only the OK-Cancel member differs, spelled
            // OkCancel on the frame side and OKCancel in WPF.
            CreateMap<MessageBoxButton, System.Windows.MessageBoxButton>().ConvertUsing((s, d) =>
            {
                switch (s)
                {
                    case MessageBoxButton.OK:
                        return System.Windows.MessageBoxButton.OK;
                    case MessageBoxButton.OkCancel:
                        return System.Windows.MessageBoxButton.OKCancel;
                    case MessageBoxButton.YesNoCancel:
                        return System.Windows.MessageBoxButton.YesNoCancel;
                    case MessageBoxButton.YesNo:
                        return System.Windows.MessageBoxButton.YesNo;
                    default:
                        // No other button layout is accepted; an undefined value throws instead of
                        // defaulting to OK.
                        throw new ArgumentOutOfRangeException(nameof(s), s, null);
                }
            });
            // The reverse direction mirrors the forward one, so a round trip through both maps
            // returns the starting value for each of the four layouts.
            CreateMap<System.Windows.MessageBoxButton,MessageBoxButton>().ConvertUsing((s, d) =>
            {
                switch (s)
                {
                    case System.Windows.MessageBoxButton.OK:
                        return MessageBoxButton.OK;
                    case System.Windows.MessageBoxButton.OKCancel:
                        return MessageBoxButton.OkCancel;
                    case System.Windows.MessageBoxButton.YesNoCancel:
                        return MessageBoxButton.YesNoCancel;
                    case System.Windows.MessageBoxButton.YesNo:
                        return MessageBoxButton.YesNo;
                    default:
                        // Unlisted WPF button values throw here too.
                        throw new ArgumentOutOfRangeException(nameof(s), s, null);
                }
            });
        }

        private void SetResultTypeConversions()
        {
            // The five result values map one-to-one by name, with None included so that a
            // dismissed box without a choice still converts.
            CreateMap<MessageBoxResult, System.Windows.MessageBoxResult>().ConvertUsing((s, d) =>
            {
                switch (s)
                {
                    case MessageBoxResult.None:
                        return System.Windows.MessageBoxResult.None;
                    case MessageBoxResult.OK:
                        return System.Windows.MessageBoxResult.OK;
                    case MessageBoxResult.Cancel:
                        return System.Windows.MessageBoxResult.Cancel;
                    case MessageBoxResult.Yes:
                        return System.Windows.MessageBoxResult.Yes;
                    case MessageBoxResult.No:
                        return System.Windows.MessageBoxResult.No;
                    default:
                        // A result outside the five listed throws instead of being coerced to
                        // None.
                        throw new ArgumentOutOfRangeException(nameof(s), s, null);
                }
            });
            // The reverse map mirrors the forward one, so any of the five results survives a round
            // trip unchanged.
            CreateMap<System.Windows.MessageBoxResult, MessageBoxResult>().ConvertUsing((s, d) =>
            {
                switch (s)
                {
                    case System.Windows.MessageBoxResult.None:
                        return MessageBoxResult.None;
                    case System.Windows.MessageBoxResult.OK:
                        return MessageBoxResult.OK;
                    case System.Windows.MessageBoxResult.Cancel:
                        return MessageBoxResult.Cancel;
                    case System.Windows.MessageBoxResult.Yes:
                        return MessageBoxResult.Yes;
                    case System.Windows.MessageBoxResult.No:
                        return MessageBoxResult.No;
                    default:
                        // WPF results beyond the five listed have no frame counterpart and throw.
                        throw new ArgumentOutOfRangeException(nameof(s), s, null);
                }
            });
        }
    }
}
