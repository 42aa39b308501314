using System;
using System.Linq;

namespace MelmeNix.DtmInterop.FdtAdapter
{
    public static partial class DataMapper
    {
        /// <summary>
        /// Maps a value (an enum) of one interface version to the same value of the other.
        /// </summary>
        public static TDestination MapValue<TDestination>(object source) where TDestination : struct
        {
            return ConvertValue<TDestination>(source);
        }

        /// <summary>
        /// Maps a data object of one interface version to the matching data object of the other.
        /// </summary>
        public static TDestination DataMap<TSource, TDestination>(TSource source)
        {
            if (source == null)
            {
                return default(TDestination);
            }

            return ConvertObject<TDestination>(source, typeof(TSource));
        }

        /// <summary>
        /// Hands an interface on as <typeparamref name="T"/>: as it is where it already is one, else wrapped in the
        /// adapter of this assembly that implements <typeparamref name="T"/> over it.
        /// </summary>
        public static T Adapt<T>(object source) where T : class
        {
            if (source == null || source is T)
            {
                return (T)source;
            }

            var constructor = typeof(DataMapper).Assembly.GetTypes()
                .Where(t => !t.IsAbstract && typeof(T).IsAssignableFrom(t))
                .SelectMany(t => t.GetConstructors())
                .FirstOrDefault(c => c.GetParameters().Length == 1 && c.GetParameters()[0].ParameterType.IsInstanceOfType(source));
            if (constructor == null)
            {
                throw new InvalidCastException(source.GetType().FullName + " -> " + typeof(T).FullName);
            }

            return (T)constructor.Invoke(new[] { source });
        }
    }
}
