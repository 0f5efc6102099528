// Stand-in for Word: placeholder
