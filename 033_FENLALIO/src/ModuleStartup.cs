/// <summary>
/// The static constructor calls vJiGl01UUJfXfNWas3.DyyVDbaRvM1YfIq9il.vEB6drODu once, the first
/// time this class is used.
/// </summary>
internal class ModuleStartup
{
	static ModuleStartup()
	{
		vJiGl01UUJfXfNWas3.DyyVDbaRvM1YfIq9il.vEB6drODu();
	}
}
