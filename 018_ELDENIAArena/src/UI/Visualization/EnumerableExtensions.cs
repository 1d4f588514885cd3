/*
 * Sequence helpers that each walk the items once, in order. Any and Transform take the sequence as
 * an ordinary argument. Equal is an extension method that checks that every item maps to one
 * shared value.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Small sequence helpers used by the property wrappers and dialogs.
    /// </summary>
    public static class EnumerableExtensions
    {
        /// <summary>
        /// Stops at the first item that matches. An empty sequence gives false.
        /// </summary>
        public static bool Any<T>(IEnumerable<T> items, Func<T, bool> predicate)
        {
            foreach (T item in items)
            {
                if (predicate(item))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The value that every item gives; throws InvalidOperationException when the items give
        /// different values or there are none.
        /// </summary>
        public static TValue Equal<T, TValue>(this IEnumerable<T> items, Func<T, TValue> selector)
        {
            // A flag marks the first item rather than a comparison with default(TValue). This way,
            // a first value of 0 or null is still taken as the value the later items must match.
            bool first = true;
            TValue value = default(TValue);
            foreach (T item in items)
            {
                TValue current = selector(item);
                if (first)
                {
                    value = current;
                    first = false;
                }
                else if (!EqualityComparer<TValue>.Default.Equals(value, current))
                {
                    // For example, selector values 3, 3, 4 throw here on the third item.
                    throw new InvalidOperationException("The items give different values.");
                }
            }
            if (first)
                throw new InvalidOperationException("There are no items.");
            return value;
        }

        /// <summary>
        /// Builds the list eagerly: each item is converted once, in order, into a new list. Empty
        /// input gives an empty list.
        /// </summary>
        public static List<TResult> Transform<T, TResult>(IEnumerable<T> items, Func<T, TResult> converter)
        {
            List<TResult> result = new List<TResult>();
            foreach (T item in items)
            {
                result.Add(converter(item));
            }
            return result;
        }
    }
}
