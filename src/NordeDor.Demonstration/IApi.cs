namespace NordeDor.Demonstration
{
	/// <summary>
	/// Hook contract whose bounds use the same top, left, bottom, right order as the capture
	/// contract.
	/// </summary>
	internal interface IApi
	{
		bool Set_Hook(int threadID, int top, int left, int bottom, int right);

		bool UnSet_Hook();

		bool Get_Values(ref int ptop, ref int pleft, ref int pbottom, ref int pright);

		bool Display_Updated(int top, int left, int bottom, int right);
	}
}
