namespace HIT.Graphic.Sc
{
	/// <summary>The top view of an element.</summary>
	public interface IPicturePlanFactory : IPictureFactory { }

	/// <summary>The side view of an element.</summary>
	public interface IPictureCutFactory : IPictureFactory { }

	/// <summary>The front view of an element.</summary>
	public interface IPictureFrontFactory : IPictureFactory { }
}
