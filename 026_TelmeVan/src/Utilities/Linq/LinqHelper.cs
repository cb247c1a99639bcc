using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace TelmeVan.Utilities.Linq
{
	/// <summary>
	/// This is the class with the extension method, making it available for use
	/// on an IEnuerable of items.
	/// </summary>
	public static class LinqHelper
	{
		/// <summary>
		/// WhereIn Linq Helper
		/// Example:
		///     context.Customers.WhereIn(new[] { "A", "B" }, c => c.LastName)
		/// </summary>
		/// <typeparam name="TSource">Type of source</typeparam>
		/// <typeparam name="TValue">Type of Value</typeparam>
		/// <param name="source">Object</param>
		/// <param name="values">Values</param>
		/// <param name="valueSelector">Selector</param>
		/// <returns>IQueryable</returns>
		public static IQueryable<TSource> WhereIn<TSource, TValue>
		(
			this IQueryable<TSource> source,
			IEnumerable<TValue> values,
			Expression<Func<TSource, TValue>> valueSelector)
		{
			if (valueSelector == null)
			{
				throw new ArgumentNullException("valueSelector");
			}
			if (values == null)
			{
				throw new ArgumentNullException("values");
			}

			Expression<Func<TSource, bool>> where;
			if (!values.Any())
			{
				where = e => false;
				return source.Where(where);
			}

			var parameter = valueSelector.Parameters.Single();

			// value => object.Equals(valueSelector(value), values[n])
			var equalsExpressions =
				values.Select(value => (Expression)Expression.Equal(valueSelector.Body, Expression.Constant(value, typeof(TValue))));

			// Aggregate the `Equals` expressions into a single `OR` expression
			var body =
				equalsExpressions.Aggregate(
					(accumulate, equal) => Expression.Or(accumulate, equal));

			// Create the lambda expression by combining the equality comparisions with 
			// the single parameter
			where = Expression.Lambda<Func<TSource, bool>>(body, parameter);

			return source.Where(where);
		}

        public static IEnumerable<TSource> DistinctBy<TSource, TKey>(
            this IEnumerable<TSource> source, Func<TSource, TKey> keySelector)
        {
            var seenKeys = new HashSet<TKey>();
            foreach (var element in source)
            {
                if (seenKeys.Add(keySelector.Invoke(element)))
                {
                    yield return element;
                }
            }
        }
	}
}
