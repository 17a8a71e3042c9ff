/*
 * Stand-in for the one function of the Windows gdi32.dll that the programs' CPrint.vb calls:
 * GetDeviceCaps, asked for the printer's unprintable offset (PHYSICALOFFSETX = 112,
 * PHYSICALOFFSETY = 113). The printer here is CUPS's PDF printer, which has no unprintable
 * margin, so both are 0; no other index is asked for. Mono maps gdi32.dll to this library
 * through the dllmap in gdi32.dll.config, copied beside each assembly that calls it.
 */
int GetDeviceCaps(void *hdc, int index)
{
	(void)hdc;
	(void)index;
	return 0;
}
