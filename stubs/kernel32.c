/* Stand-in for kernel32.dll: to be written (INI files). */
