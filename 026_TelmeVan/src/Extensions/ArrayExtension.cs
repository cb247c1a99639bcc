/*
 * Filters an array with a predicate and maps each match through a converter in one pass, returning
 * a new array that keeps the original order.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Extensions 
{
    public static class ArrayExtension
    {
        public static TOutput[] FindAndConvertAll<TInput, TOutput>(this TInput[] array, Predicate<TInput> match, Converter<TInput, TOutput> converter)
        {

            if (match == null)
            {
                throw new ArgumentNullException("match");
            }

            if (converter == null)
            {
                throw new ArgumentNullException("converter");
            }

            List<TOutput> list = new List<TOutput>();
            // A null array is not checked and throws here; an empty array yields an empty result.
            foreach (TInput obj in array)
            {
                if (match(obj))
                {
                    list.Add(converter(obj));
                }
            }
            return list.ToArray();
        }
    }
}
