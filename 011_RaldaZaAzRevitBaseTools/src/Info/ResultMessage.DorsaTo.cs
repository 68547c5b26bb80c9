namespace RaldaZa.AzRevitBase.Info {
	/// <summary>
	/// 结果信息: how a connection of 012 DorsaTo's pipe, duct and tray tools ended, which the windows report (绘制立管 names its entries in Chinese).
	/// </summary>
	public enum ResultMessage {
		None,
		OK,
		Success,
		Scuccess,
		UnknownError,
		ArgumentException,
		ArgumentNullException,
		InvalidOperationExceptionOne,
		InvalidOperationExceptionTwo,
		CreateTeeException,
		CreateTeeFailed,
		CreateTeeInvalidOperation,
		FitPipeTypeError,
		MepCurveNotCollinear,
		NotFoundParameterFault,
		ParameterNotFound,
		NotNeedMakeTeeFitting,
		TransBuildParameterError,
		TransCreatTeeFittingError,
		TransMakeTeeError,
		操作成功,
		连接失败,
		创建部件失败,
		指定了无效参数,
		不共线管线,
		未知错误,
		构件没有角度参数
	}
}
