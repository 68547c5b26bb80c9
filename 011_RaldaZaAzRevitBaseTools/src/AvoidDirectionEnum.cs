namespace RaldaZa.AzRevitBase.Tools {
	/// <summary>
	/// 偏移方向: the side a run is moved to when it avoids another. Up and down are along Z for level runs; left and
	/// right are across the run (see PipeAvoid.DirectionAxisByLine).
	/// </summary>
	public enum AvoidDirectionEnum {
		Up,
		Down,
		Left,
		Right
	}
}
