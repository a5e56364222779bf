/*
 * Pairs a name with a number, both kept as plain strings.
 */
namespace PriviZo.Functions.NetCommunity
{
	struct PairObject
	{
		public string Name;
		public string Number;
		/// <summary>
		/// Copies both arguments as given, without validating them or checking for null.
		/// </summary>
		public PairObject(string name, string number)
		{
			Name = name;
			Number = number;
		}
	}
}
