#pragma warning disable 1591

namespace selmevio.iPhone.PcSuite.ndBookMark {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Linq.Expressions;
	
	public enum WebBookmarkType {
		WebBookmarkTypeList,
		WebBookmarkTypeLeaf,
		WebBookmarkTypeFolder = WebBookmarkTypeList,
	}
}
#pragma warning restore 1591
